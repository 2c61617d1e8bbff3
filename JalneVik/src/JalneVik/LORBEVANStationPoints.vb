' Geoprocessing tool that takes a polyline feature layer, an output feature class path, a distance
' and an optional spatial reference, and passes them to OutputBuilder.CreateStationPoints to write
' a point feature class. ParameterInfo fixes the parameter order (0 input, 1 output, 2 distance, 3
' spatial reference), and Validate and Execute both read paramValues by those same indexes.
' Validate runs the library's internal checks, then derives a point-shaped output schema from the
' input's fields plus added fields, and warns when the chosen spatial reference differs from the
' input's. Execute unpacks the values, settles overwrite and spatial reference, runs the access
' checks, then creates the output between progress notices. The field pInDistance is scratch
' storage for whichever value is being read, in both methods.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPToolBackground besides IGPFunction so the host can query CanRunInBackground.
''' </summary>
Public Class LORBEVANStationPoints
    Implements IGPFunction, IGPToolBackground

    'Declare class variables
    Private pInDistance As IGPValue
    ''' <summary>
    ''' Parameter array that Validate reads; ParameterInfo fills it on first use. Execute reads
    ''' the run's parameter values through a local array and leaves this one as it is.
    ''' </summary>
    Private pInArrSite As IArray
    ''' <summary>
    ''' One GPUtilities instance, created with the object and shared by Validate and Execute for
    ''' unpacking, existence tests, decoding, packing and deleting values.
    ''' </summary>
    Private pGPUtilities As IGPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes only from NativeMethods.IsInBackground; the setter discards any
            ' value, so callers cannot change it.
            Return NativeMethods.IsInBackground()
        End Get
        Set(ByVal Value As Boolean)
            'Do Nothing
        End Set
    End Property

#Region "IGPFunction Interface Implentation"
    '*****************************************************************************
    '* These properties define what shows up when the system browses to the script
    '*****************************************************************************

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' Execute reuses this display name as the command text shown in its progress notices.
            Return ResourceLoader.GetString(22570)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.GetFullNameObject(57), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1129
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' No separator is inserted between the application directory and the resource text, so
            ' any separator must already be part of one of the two strings.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(180554)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3846)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            'Only return a dialog if one is needed
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        'Only return a renderer if one is needed
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The host's licence query is answered solely by KeyTable.CheckLicence; the
        ' NativeMethods.CheckLicence call in Validate is a separate check.
        Return KeyTable.CheckLicence()
    End Function

    '*****************************************************************************
    '* This property defines the parameters that show up on the dialog
    '*****************************************************************************

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Any failure while building the array returns Nothing rather than a partial array;
            ' Validate stores that result, so its loop then raises on Count and ends in its Catch,
            ' and the next Validate call tries to build the array again.
            Try
                Dim pParams As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pGPFeatureClassDom As IGPFeatureClassDomain
                'Param 0 - Input Line Features
                Dim pDialogParam As IGPParameterEdit = New GPParameterClass
                ' The domain restricts the input to layers whose geometry is polyline.
                pGPFeatureClassDom = New GPFeatureClassDomainClass
                pGPFeatureClassDom.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                pDialogParam.DataType = New GPFeatureLayerTypeClass
                pDialogParam.Domain = pGPFeatureClassDom
                ' A new, empty feature layer value, so IsEmpty stays true until a layer is chosen
                ' and Validate skips this parameter until then.
                pDialogParam.Value = New GPFeatureLayerClass
                pDialogParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pDialogParam.DisplayName = ResourceLoader.GetString(153949)
                pDialogParam.Name = ResourceLoader.GetString(153976)
                pDialogParam.Enabled = True
                pDialogParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pDialogParam)
                'Param 1 - Output Feature Class
                pDialogParam = New GPParameterClass
                ' Validate later replaces this value with a point-shaped clone carrying the
                ' derived field list, which is how the output schema becomes visible before the
                ' run.
                pDialogParam.DataType = New DEFeatureClassTypeClass
                pDialogParam.Value = New DEFeatureClassClass
                pDialogParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pDialogParam.DisplayName = ResourceLoader.GetString(154003)
                pDialogParam.Enabled = True
                pDialogParam.Name = ResourceLoader.GetString(154044)
                pDialogParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pDialogParam)
                'Param 2 - Distance
                pDialogParam = New GPParameterClass
                ' Execute reads this value through CDbl on its text, so the stored double must
                ' round-trip through text.
                pDialogParam.DataType = New GPDoubleTypeClass
                pDialogParam.Value = New GPDoubleClass
                pDialogParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pDialogParam.DisplayName = ResourceLoader.GetString(175115)
                pDialogParam.Enabled = True
                pDialogParam.Name = ResourceLoader.GetString(175148)
                pDialogParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pDialogParam)
                'Param 3 - Spatial Reference
                pDialogParam = New GPParameterClass
                pDialogParam.DataType = New GPSpatialReferenceTypeClass
                pDialogParam.Value = New GPSpatialReferenceClass
                pDialogParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pDialogParam.DisplayName = ResourceLoader.GetString(156876)
                pDialogParam.Enabled = True
                pDialogParam.Name = ResourceLoader.GetString(158522)
                ' Optional: when left empty, Execute uses the input layer's spatial reference.
                pDialogParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParams.Add(pDialogParam)

                Return pParams
            Catch
                Return Nothing
            End Try
        End Get
    End Property

#End Region

    'Validate is used for on-the-fly validation of the values entered into the 
    'parameters constructed in the ParameterInfo property procedure.

    Private Function Validate(ByVal paramValues As IArray, ByVal updateValues As Boolean, _
                             ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                             As IGPMessages Implements IGPFunction.Validate

        ' pOutInStations is filled only when parameter 0 names an existing dataset; the j = 3
        ' branch later in the same loop relies on it, so parameter 0 must be processed before
        ' parameter 3.
        Dim pOutInStations As IFeatureClass = Nothing, j As Integer = 0

        Dim pGPMessages As IGPMessages
        pGPMessages = New GPMessagesClass

        Try
            'Check GP Licensing
            NativeMethods.CheckLicence()

            ' The parameter template is built once and cached in the field for later Validate
            ' calls.
            If pInArrSite Is Nothing Then
                pInArrSite = ParameterInfo
            End If
            ' InternalValidate returns one message per parameter in parameter order, which is why
            ' ReplaceError and ReplaceWarning below can address a parameter by j.
            pGPMessages = pGPUtilities.InternalValidate(pInArrSite, paramValues, updateValues, True, envMgr)

            'Cycle through parameters
            For j = 0 To pInArrSite.Count - 1
                ' pParam is the template entry (used for its display name) and pEditParam the
                ' current value at the same index; both arrays share the ParameterInfo order.
                Dim pParam As IGPParameter = CType(pInArrSite.Element(j), IGPParameter)
                Dim pEditParam As IGPParameter = CType(paramValues.Element(j), IGPParameter)
                'Unpack each value from the GP values input
                pInDistance = pGPUtilities.UnpackGPValue(pEditParam)
                Dim pMessage As IGPMessage
                pMessage = pGPMessages.GetMessage(j)
                'Do validation checks
                If (pInDistance.IsEmpty = False) Then
                    If (j = 0) Then
                        ' When the input does not exist, pOutInStations stays Nothing and the
                        ' spatial reference comparison for parameter 3 is skipped.
                        If (pGPUtilities.Exists(pInDistance) = True) Then
                            Dim wsName As String = pInDistance.GetAsText
                            If wsName.Contains(ResourceLoader.GetString(53818)) Then
                                wsName = PathNormalizer.RemoveWSPathNet(wsName)
                            End If
                            ' DecodeFeatureLayer fills pOutInStations through its second argument.
                            pGPUtilities.DecodeFeatureLayer(pInDistance, pOutInStations, Nothing)
                        End If
                    ElseIf (j = 1) Then
                        Dim sVal As String = pInDistance.GetAsText
                        If sVal.Contains(ResourceLoader.GetString(53818)) Then
                            sVal = PathNormalizer.RemoveWSPathNet(sVal)
                        End If
                        Dim sExt As String = FieldHelper.GetFileExtension(sVal)
                        ' An output path without an extension leaves the output schema untouched.
                        If sExt <> String.Empty Then
                            Dim pParam0 As IGPParameter = CType(paramValues.Element(0), IGPParameter)
                            Dim GPValueBuffer0 As IGPValue = pGPUtilities.UnpackGPValue(pParam0)
                            ' The schema is derived from the input's table description; if
                            ' parameter 0 cannot be decoded, the loop ends, so parameter 3 is not
                            ' checked either.
                            Dim pDETable As IDETable = pGPUtilities.DecodeDETable(GPValueBuffer0)
                            If pDETable Is Nothing Then Exit For
                            Dim pDEFC As IDEFeatureClass = CType(pDETable, IDEFeatureClass)
                            Dim pFields As IFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                            ' The input's fields are cloned so the additions below never touch the
                            ' input's own field set.
                            Dim pClone As IClone = CType(pFields, IClone)
                            Dim pNewClone As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Dim pNewFields As IFields = Nothing
                            ' The extension selects the field conversion: one extension uses
                            ' GetNewFields_PGDB_11_Access, either of two others uses
                            ' GetNewFields_Generic_Shp, and any other extension keeps the plain
                            ' clone.
                            If sExt = ResourceLoader.GetString(62093) Then
                                pNewFields = FieldHelper.GetNewFields_PGDB_11_Access(CType(pNewClone, IFields), Nothing)
                            ElseIf sExt = ResourceLoader.GetString(66182) Or sExt = ResourceLoader.GetString(62112) Then
                                Dim bIsNameOK As Boolean = True
                                If FieldHelper.IsNameOkForShapefileFds(sVal, bIsNameOK) Then
                                    ' Only when the helper returns True and bIsNameOK reads False
                                    ' is error code 2 placed on parameter 1; the loop then ends,
                                    ' leaving later parameters unchecked.
                                    If bIsNameOK = False Then
                                        pGPMessages.ReplaceError(j, 2, pParam.DisplayName & _
                                                                  ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pNewFields = FieldHelper.GetNewFields_Generic_Shp(CType(pNewClone, IFields))
                            End If

                            ' A Nothing result from the conversion helper keeps the unconverted
                            ' clone rather than dropping the schema.
                            If Not pNewFields Is Nothing Then
                                pNewClone = CType(pNewFields, IFieldsEdit)
                            End If

                            Dim indx As Long
                            ' Each of the five fields is appended only when FindField returns -1,
                            ' so names already present are never duplicated; for example, an input
                            ' that already has a field with the first name keeps that field's
                            ' existing type, and only the four double fields are added.
                            indx = pNewClone.FindField(ResourceLoader.GetString(64580))
                            If indx = -1 Then
                                Dim pNewField1 As IFieldEdit = New FieldClass
                                pNewField1.Name_2 = ResourceLoader.GetString(64580)
                                pNewField1.Type_2 = esriFieldType.esriFieldTypeInteger
                                pNewClone.AddField(pNewField1)
                            End If
                            indx = pNewClone.FindField(ResourceLoader.GetString(8131))
                            If indx = -1 Then
                                Dim pNewField22 As IFieldEdit = New FieldClass
                                pNewField22.Name_2 = ResourceLoader.GetString(8131)
                                pNewField22.Type_2 = esriFieldType.esriFieldTypeDouble
                                pNewClone.AddField(pNewField22)
                            End If
                            indx = pNewClone.FindField(ResourceLoader.GetString(8140))
                            If indx = -1 Then
                                Dim pNewField2 As IFieldEdit = New FieldClass
                                pNewField2.Name_2 = ResourceLoader.GetString(8140)
                                pNewField2.Type_2 = esriFieldType.esriFieldTypeDouble
                                pNewClone.AddField(pNewField2)
                            End If
                            indx = pNewClone.FindField(ResourceLoader.GetString(91182))
                            If indx = -1 Then
                                Dim pNewField3 As IFieldEdit = New FieldClass
                                pNewField3.Name_2 = ResourceLoader.GetString(91182)
                                pNewField3.Type_2 = esriFieldType.esriFieldTypeDouble
                                pNewClone.AddField(pNewField3)
                            End If
                            indx = pNewClone.FindField(ResourceLoader.GetString(105364))
                            If indx = -1 Then
                                Dim pNewField4 As IFieldEdit = New FieldClass
                                pNewField4.Name_2 = ResourceLoader.GetString(105364)
                                pNewField4.Type_2 = esriFieldType.esriFieldTypeDouble
                                pNewClone.AddField(pNewField4)
                            End If

                            ' The output value is cloned, set to point geometry and given the
                            ' derived fields, then packed back into parameter 1, so the user's
                            ' value object itself is not altered.
                            Dim pClone2 As IClone = CType(pInDistance, IClone)
                            Dim pCloneFC As IGPValue = CType(pClone2.Clone, IGPValue)
                            Dim pDEFC2 As IDEFeatureClass = CType(pCloneFC, IDEFeatureClass)
                            pDEFC2.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                            pDETable = CType(pDEFC2, IDETable)
                            pDETable.Fields = pNewClone
                            pCloneFC = CType(pDETable, IGPValue)
                            pGPUtilities.PackGPValue(pCloneFC, pEditParam)
                        End If
                    ElseIf (j = 3) Then
                        'Verify Spatial Reference
                        If TypeOf pInDistance Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                            pInDistance = pGPUtilities.UnpackGPValue(pInDistance)
                        End If
                        Dim pGPSpatialRef As IGPSpatialReference = CType(pInDistance, IGPSpatialReference)
                        Dim pCoordSys As ESRI.ArcGIS.Geometry.ISpatialReference = pGPSpatialRef.SpatialReference
                        ' The comparison needs the input feature class decoded at j = 0; without
                        ' it no warning is possible.
                        If Not pOutInStations Is Nothing Then
                            Dim pGeoDS As IGeoDataset = CType(pOutInStations, IGeoDataset)
                            Dim pCoordSys1 As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDS.SpatialReference
                            If Not NativeMethods.SpatialReferencesEqual(pCoordSys1, pCoordSys) Then
                                ' Only a warning: the tool can still run, and Execute falls back
                                ' to the input's spatial reference in that case.
                                pGPMessages.ReplaceWarning(j, ResourceLoader.GetString(180599))
                            End If
                        End If
                    End If
                End If
            Next
            Return pGPMessages
        Catch
            ' The error is added to the messages already produced, so earlier per-parameter
            ' results are returned along with it.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pGPMessages
        End Try
    End Function

    Private Sub Execute(ByVal paramValues As IArray, ByVal trackcancel As ITrackCancel, _
                        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                        ByVal message As IGPMessages) Implements IGPFunction.Execute


        Dim pInMaxDistance As Double, pOutCoordSys As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
        Dim pOutInStations As IFeatureClass = Nothing
        Dim bNotified As Boolean = False

        Try
            'Save off GP Array
            Dim pInArrSite As IArray = paramValues

            'Unpack each value from the GP values input
            Dim pParamV As IGPParameter, pGPParam As IGPParameter = CType(pInArrSite.Element(0), IGPParameter)
            ' Each parameter's value is read directly and unwrapped when it is a variable,
            ' mirroring the unpacking Validate does.
            pInDistance = pGPParam.Value
            If (TypeOf pInDistance Is ESRI.ArcGIS.Geodatabase.IGPVariable) Then
                '// this condition may happen if using Model Builder
                pInDistance = pGPUtilities.UnpackGPValue(pInDistance)
            End If
            ' The decoded input feature class supplies both the data passed to CreateStationPoints
            ' and the default spatial reference.
            pGPUtilities.DecodeFeatureLayer(pInDistance, pOutInStations, Nothing)
            'Unpack GP parameter each value from the GP values input
            pParamV = CType(pInArrSite.Element(1), IGPParameter)
            pInDistance = pParamV.Value
            If (TypeOf pInDistance Is ESRI.ArcGIS.Geodatabase.IGPVariable) Then
                '// this condition may happen if using Model Builder
                pInDistance = pGPUtilities.UnpackGPValue(pInDistance)
            End If
            '// Get output as string
            Dim OutPoint As String = pInDistance.GetAsText
            'Unpack each value from the GP values input
            Dim pGPEnv As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            ' With overwrite on, an existing output is deleted before creation, once the checks
            ' below have passed, with a warning; with overwrite off, an error is recorded instead
            ' and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' pOutVal is set only on the overwrite path; a Nothing value later means there is
            ' nothing to delete.
            If pGPUtilities.Exists(pInDistance) Then
                If (pGPEnv.OverwriteOutput) Then
                    pOutVal = pInDistance
                Else
                    message.AddError(1, OutPoint & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            pParamV = CType(pInArrSite.Element(2), IGPParameter)
            pInDistance = pParamV.Value
            If TypeOf pInDistance Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                '// this condition may happen if using Model Builder
                pInDistance = pGPUtilities.UnpackGPValue(pInDistance)
            End If

            ' The distance is parsed from text; empty or non-numeric text raises, and the Catch
            ' reports it as error 2.
            pInMaxDistance = CDbl(pInDistance.GetAsText)

            pParamV = CType(pInArrSite.Element(3), IGPParameter)
            pInDistance = pParamV.Value
            If (TypeOf pInDistance Is ESRI.ArcGIS.Geodatabase.IGPVariable) Then
                '// this condition may happen if using Model Builder
                pInDistance = pGPUtilities.UnpackGPValue(pInDistance)
            End If

            Dim pGeoDS As IGeoDataset = CType(pOutInStations, IGeoDataset)
            Dim pCoordSys As ESRI.ArcGIS.Geometry.ISpatialReference
            pCoordSys = pGeoDS.SpatialReference
            ' The output always ends up with a spatial reference equal to the input's: with input
            ' in reference A, an empty parameter 3 gives A, and a chosen reference B that does not
            ' compare equal gives a warning and then A again.
            If Not pInDistance.IsEmpty Then
                Dim pGPSpatialRef As IGPSpatialReference = CType(pInDistance, IGPSpatialReference)
                pOutCoordSys = pGPSpatialRef.SpatialReference
                If Not NativeMethods.SpatialReferencesEqual(pCoordSys, pOutCoordSys) Then
                    message.AddWarning(ResourceLoader.GetString(165844))
                    pOutCoordSys = pCoordSys
                End If
            Else
                pOutCoordSys = pCoordSys
            End If

            'Check Product Access
            If ((2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10) Then
                Dim bPopBox As Boolean = NativeMethods.PopBox(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If Not KeyTable.CheckOS(KeyTable.GetOS()) Then
                NativeMethods.PopBox(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only now, after every check has passed, and directly before the new
            ' output is created.
            If pOutVal IsNot Nothing Then
                message.AddWarning(OutPoint & ResourceLoader.GetString(153542))
                pGPUtilities.Delete(pOutVal)
            End If

            Dim ProcessName As String = ResourceLoader.GetString(155425)
            Dim sCommand As String = DisplayName
            ' bNotified records that the opening notice was shown, so the Catch shows the closing
            ' notice only when a matching opening notice exists.
            DialogHelper.NotifyBox(ResourceLoader.GetString(155480), sCommand, True)
            bNotified = True
            ' CreateStationPoints receives the input feature class, the output path text, the
            ' parsed distance and the resolved spatial reference; a Nothing result is treated as
            ' failure.
            Dim pOutSite As IFeatureClass = OutputBuilder.CreateStationPoints(pOutInStations, _
                                                                         OutPoint, pInMaxDistance, pOutCoordSys)
            If pOutSite Is Nothing Then
                ' Failure adds error 2, shows a failure notice, then the same closing notice used
                ' on success.
                message.AddError(2, ResourceLoader.GetString(153836) & sCommand & ProcessName)
                Dim bNotifyBox As Boolean = DialogHelper.NotifyBox(ResourceLoader.GetString(54021), sCommand, True)
                bNotifyBox = DialogHelper.NotifyBox(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                ' Success shows its own notice followed by the shared closing notice.
                Dim bNotifyBox As Boolean = DialogHelper.NotifyBox(ResourceLoader.GetString(54127), sCommand, True)
                bNotifyBox = DialogHelper.NotifyBox(ResourceLoader.GetString(54036), "", False)
            End If

        Catch
            ' Any exception, including a failed parse or a missing input, becomes error 2 carrying
            ' Err.Description.
            message.AddError(2, ResourceLoader.GetString(158571) & Err.Description)
            If bNotified Then DialogHelper.NotifyBox(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
