' Snaps the polygons of one feature layer to a second layer and writes the result to a new feature
' class, as a geoprocessing tool. ParameterInfo defines seven parameters, and both Validate and
' Execute read them by position, so reordering them means changing all three. Validate loads the
' definitions once, runs the framework's internal checks, then adds checks for some positions:
' matching spatial references, an output schema built from the first input's fields, and a
' non-negative tolerance. Execute reads the same positions, handles an existing output, runs two
' license checks, then calls PolygonSnapper.Snap or SnapAppend while reporting progress through
' DialogHelper.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can ask whether
''' the tool may run in the background.
''' </summary>
Public Class LORBEVANSnapPolygons
Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    'New Snap Tool
    Private pSnapInputs As IGPValue

    ''' <summary>
    ''' Holds the parameter definitions from ParameterInfo; it is filled on the first Validate call
    ''' and reused afterwards, while Execute declares its own local of the same name.
    ''' </summary>
    Dim pinputParameters As IArray

    ''' <summary>
    ''' One utilities instance, shared by Validate and Execute, does all unpacking, decoding,
    ''' existence checks and deletion of geoprocessing values.
    ''' </summary>
    Dim pGPUtilities As GPUtilities = New GPUtilities

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' NativeMethods alone decides whether background running is allowed; the setter below
            ' ignores any value the host assigns.
            Return NativeMethods.BackgroundProcessingAllowed()
        End Get
        Set(ByVal Value As Boolean)
            'do nothing
            Exit Property
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The same display name also labels the progress dialog in Execute.
            Return ResourceLoader.GetString(50652)
        End Get

    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.CreateName(134)
        End Get

    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1118
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is a plain concatenation of the application directory and a resource
            ' string, with no separator added between them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(185574)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(7199)
        End Get

    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied for this tool.
            Return Nothing

        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer

        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is delegated to KeyTable; Execute runs its own key check again before doing
        ' any work.
        Return KeyTable.CheckLicense()

    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo

        Get
            ' If building any definition throws, the whole property returns Nothing rather than a
            ' partial array, and Validate then ends in its catch block with a general error.
            Try
                Dim parameterArray As IArray = New ArrayClass
                Dim fcDomain As IGPFeatureClassDomain
                ' Each parameter is a fresh GPParameterClass, because the array keeps references
                ' and reusing one object would make every entry the same parameter.
                Dim parameter As IGPParameterEdit = New GPParameterClass

                '0 Input Feature Class
                fcDomain = New GPFeatureClassDomainClass
                ' The domain limits the first input to polygon layers; the snap-to layer below
                ' gets no domain, so it accepts any geometry type.
                fcDomain.AddType(esriGeometryType.esriGeometryPolygon)
                parameter.DataType = New GPFeatureLayerTypeClass
                parameter.Domain = fcDomain
                parameter.Value = New GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153949)
                parameter.Name = ResourceLoader.GetString(153976)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)


                '1 SnapTo Feature Class
                parameter = New GPParameterClass
                ' No geometry domain is set here, unlike the first input.
                parameter.DataType = New GPFeatureLayerTypeClass
                parameter.Value = New GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(177355)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(177390)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                '2 Output Feature Class
                parameter = New GPParameterClass
                ' The output starts as an empty DEFeatureClass; Validate later replaces its value
                ' with a clone that carries the derived field schema and shape type.
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ResourceLoader.GetString(154003)
                parameter.Name = ResourceLoader.GetString(154044)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                '3 Weed Tolerance
                parameter = New GPParameterClass
                ' The tolerance is a plain double; the only range check is in Validate, which
                ' rejects values below zero.
                parameter.DataType = New GPDoubleTypeClass
                parameter.Value = New GPDoubleClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180283)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(180312)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)


                '4 Extra Option control
                parameter = New GPParameterClass
                parameter.DataType = New GPStringTypeClass
                parameter.Value = New GPStringClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(185617)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(185636)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' A coded value domain limits this string to two choices, each using the same
                ' resource string for both its name and its value.
                Dim pCodedDomain As IGPCodedValueDomain = New GPCodedValueDomainClass
                pCodedDomain.AddStringCode(ResourceLoader.GetString(54356), ResourceLoader.GetString(54356))
                pCodedDomain.AddStringCode(ResourceLoader.GetString(59467), ResourceLoader.GetString(59467))
                parameter.Domain = pCodedDomain
                parameterArray.Add(parameter)

                '5 Option Add Snap Fields (Framework Flag)
                parameter = New GPParameterClass
                parameter.DataType = New GPBooleanTypeClass
                parameter.Value = New GPBooleanClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180341)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(180374)
                ' Both framework flags are optional booleans; Execute casts each value to
                ' IGPBoolean and passes it straight to the snapper.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                '6 Option Add Snap Fields (Spatial Framework Flag)
                parameter = New GPParameterClass
                parameter.DataType = New GPBooleanTypeClass
                parameter.Value = New GPBooleanClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180401)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(180432)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                Return parameterArray
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Called by the host to check parameters; it returns one message per parameter position, and
    ''' the loop replaces those messages with errors where its own checks fail.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer

        Dim pInputFC1 As IFeatureClass = Nothing
        Dim pMsgs As IGPMessages = New GPMessagesClass
        Dim pInputFC2 As IFeatureClass = Nothing
        Dim pMsg As IGPMessage

        Try

            ' Native setup runs first; then the definitions are loaded once and InternalValidate
            ' produces the per-position messages that the loop below may overwrite.
            NativeMethods.EnsureInitialized()

            'the tool will initialize the array if it is first time called
            If pinputParameters Is Nothing Then pinputParameters = ParameterInfo

            'do internal checks
            pMsgs = pGPUtilities.InternalValidate(pinputParameters, paramvalues, updateValues, True, envMgr)

            Dim pGpParam As IGPParameter
            Dim pParam As IGPParameter

            'Process Each Value
            For i = 0 To pinputParameters.Count - 1
                ' Definitions and values are paired by position, so paramvalues must hold at least
                ' as many elements as the definition array.
                pGpParam = pinputParameters.Element(i)
                pParam = paramvalues.Element(i)
                ' The shared pSnapInputs field is overwritten on every pass and keeps the value of
                ' the last parameter after the loop.
                pSnapInputs = pGPUtilities.UnpackGPValue(pParam)

                'The InternalValidate code gets the error message.
                pMsg = pMsgs.GetMessage(i)

                'If our parameter has a value then validate it.
                If Not pSnapInputs.IsEmpty Then

                    'Check InputFeatureClass
                    If i = 0 Then
                        ' The first input is decoded only if its dataset exists; otherwise
                        ' pInputFC1 stays Nothing and the spatial reference check below is
                        ' skipped.
                        If pGPUtilities.Exists(pSnapInputs) Then
                            Dim sPath As String = pSnapInputs.GetAsText

                            If sPath.Contains(ResourceLoader.GetString(53818)) Then
                                sPath = PathNormalizer.path_up(sPath)
                            End If

                            ' Position 0 is handled before position 1 in the same loop, so
                            ' pInputFC1 is already set when the snap-to layer is compared with it.
                            pGPUtilities.DecodeFeatureLayer(pSnapInputs, pInputFC1, Nothing)
                        End If


                    ElseIf i = 1 Then
                        If pGPUtilities.Exists(pSnapInputs) Then
                            Dim sPath As String = pSnapInputs.GetAsText
                            If sPath.Contains(ResourceLoader.GetString(53818)) Then
                                sPath = PathNormalizer.path_up(sPath)
                            End If
                            pGPUtilities.DecodeFeatureLayer(pSnapInputs, pInputFC2, Nothing)
                            ' Both spatial references are read through IGeoDataset; the check runs
                            ' only when both inputs have been decoded in this call.
                            If pInputFC1 Is Nothing = False Then
                                Dim pGeoDataset As IGeoDataset = pInputFC1
                                Dim pSpatialRef1 As ISpatialReference = pGeoDataset.SpatialReference
                                pGeoDataset = pInputFC2
                                Dim pSpatialRef2 As ISpatialReference = pGeoDataset.SpatialReference
                                ' A mismatch replaces the message for the snap-to parameter with
                                ' an error, using error code 2 as the other checks do.
                                If NativeMethods.SpatialReferencesMatch(pSpatialRef1, pSpatialRef2) = False Then
                                    pMsgs.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                End If
                            End If

                        End If

                    ElseIf i = 2 Then
                        ' The output path is normalized with PathNormalizer when it contains a
                        ' given resource string, and the extension is taken from the result.
                        Dim sPath As String = pSnapInputs.GetAsText
                        If sPath.Contains(ResourceLoader.GetString(53818)) Then
                            sPath = PathNormalizer.path_up(sPath)
                        End If

                        ' The extension chooses how the output schema is built; an empty extension
                        ' skips the whole block and leaves the output value as it was.
                        Dim sExtention As String = FieldHelper.path_getextension(sPath)

                        If sExtention <> String.Empty Then

                            Dim pV As IGPValue
                            ' The schema comes from the first input parameter, not from the output
                            ' parameter itself.
                            Dim FL As IGPParameter = paramvalues.Element(0)
                            pV = pGPUtilities.UnpackGPValue(FL)

                            Dim pTab As IDETable
                            pTab = pGPUtilities.DecodeDETable(pV)


                            ' If the first input cannot be decoded as a table, the messages are
                            ' returned at once, so positions 3 to 6 get no custom checks on this
                            ' pass.
                            If pTab Is Nothing Then
                                Return pMsgs
                            End If

                            Dim FC As IDEFeatureClass = pTab
                            Dim inflds As IFieldsEdit = pTab.Fields
                            Dim vCloneF As IClone = inflds
                            ' The fields are cloned so that the mapping and the added field below
                            ' never change the input's own field set.
                            Dim ClonedFlds As IFieldsEdit = vCloneF.Clone
                            Dim ListOfOutfields As IFields = Nothing


                            ' One extension maps the fields directly, two others first pass a
                            ' read-only check and then build the fields for a text file, and any
                            ' other extension is flagged as an error on the output.
                            If sExtention = ResourceLoader.GetString(62093) Then
                                ListOfOutfields = FieldHelper.fields_with_mapping(CType(ClonedFlds, IFields), Nothing)
                            ElseIf sExtention = ResourceLoader.GetString(66182) Or sExtention = ResourceLoader.GetString(62112) Then

                                Dim bReadOnly As Boolean = True

                                ' The helper returns True when it could check the path and sets
                                ' bReadOnly; when it returns False the check is skipped and field
                                ' building goes on.
                                If FieldHelper.fields_AllFieldsReadOnly(sPath, bReadOnly) Then
                                    If Not bReadOnly Then
                                        pMsgs.ReplaceError(i, 2, String.Concat(pGpParam.DisplayName, ResourceLoader.GetString(155214)))
                                        Return pMsgs
                                    End If
                                End If

                                ListOfOutfields = FieldHelper.fields_from_textfile(CType(ClonedFlds, IFields))

                            Else
                                ' After this error the block still goes on with the unmapped field
                                ' clone, so the output value is rewritten anyway.
                                pMsgs.ReplaceError(2, 2, String.Concat(pGpParam.DisplayName, ResourceLoader.GetString(155366)))
                            End If

                            ' If the helper returns Nothing, the plain clone of the input fields
                            ' is kept.
                            If Not ListOfOutfields Is Nothing Then
                                ClonedFlds = ListOfOutfields
                            End If


                            'Add In fields if they do not Exist
                            Dim pIndexIntersect As Long = ClonedFlds.FindField(ResourceLoader.GetString(64580))
                            ' FindField returns -1 when the field is missing, so the integer field
                            ' is added only once, even though Validate runs many times on the same
                            ' value.
                            If pIndexIntersect = -1 Then
                                Dim pFieldIntersect As IFieldEdit = New Field
                                pFieldIntersect.Name_2 = ResourceLoader.GetString(64580)
                                pFieldIntersect.Type_2 = esriFieldType.esriFieldTypeInteger
                                ClonedFlds.AddField(pFieldIntersect)
                            End If

                            ' The current output value is cloned and then given the schema, rather
                            ' than changed in place.
                            Dim vCloneD As IClone = pSnapInputs
                            Dim pClonedPolygonNew As IGPValue = vCloneD.Clone

                            Dim pDEFCNew As IDEFeatureClass = pClonedPolygonNew

                            ' The output's shape type is copied from the first input, which the
                            ' domain limits to polygons.
                            pDEFCNew.ShapeType = FC.ShapeType


                            pTab = pDEFCNew

                            pTab.Fields = ClonedFlds

                            pClonedPolygonNew = pTab

                            ' Packing the new value back into the parameter gives the output
                            ' parameter the derived fields and shape type.
                            pGPUtilities.PackGPValue(pClonedPolygonNew, pParam)

                        End If
                    ElseIf i = 3 Then
                        ' Check Float is positive.
                        If CType(pSnapInputs.GetAsText, Double) < 0 Then
                            ' Negative tolerances are rejected and zero is allowed, so "-0.5"
                            ' fails and "0" passes; text that cannot convert to Double throws and
                            ' ends in the general error below.
                            pMsgs.ReplaceError(i, 2, pGpParam.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    ElseIf i = 4 Then
                        'Check Options Should be IN Radio Group
                        'Append, Replace
                    ElseIf i = 5 Then
                    ElseIf i = 6 Then
                    End If
                End If
            Next

            Return pMsgs

        Catch ex As Exception
            ' Any exception adds one general error holding Err.Description to the same message
            ' set, so messages already changed by the loop are kept.
            pMsgs.AddError(2, (String.Concat(ResourceLoader.GetString(153516), Err.Description, (ResourceLoader.GetString(153523)))))
            Return pMsgs
        End Try

    End Function

    ''' <summary>
    ''' Reads the values by the same positions as ParameterInfo and does not repeat the checks from
    ''' Validate.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFeatureClass1 As IFeatureClass = Nothing
        Dim pInputFeatureClass2 As IFeatureClass = Nothing
        Dim pParam As IGPParameter

        Dim pR As IGPBoolean
        Dim bAddFrameWorkFields As Boolean
        Dim bAddSpatialFrameWorkFields As Boolean

        Dim pOutputFeatureClass As IFeatureClass
        Dim AppendOption As String
        Dim OutFieldOption As String
        Dim bAppendFeatures As Boolean
        Dim bResult As Boolean
        Dim bProgressShown As Boolean = False

        Try

            ' From here a local array holds the runtime values, so the field keeps the definitions
            ' that Validate loads from ParameterInfo.
            Dim pinputParameters As IArray = paramvalues

            'Input Feature Class
            pParam = pinputParameters.Element(0)
            ' Values are read from pParam.Value and unpacked only when they are variables, and
            ' that pattern repeats for every parameter.
            pSnapInputs = pParam.Value

            ' The same query filter variable is passed to both DecodeFeatureLayer calls.
            Dim pQF As IQueryFilter = Nothing


            'Unpack in order to convert to FC.
            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            pGPUtilities.DecodeFeatureLayer(pSnapInputs, pInputFeatureClass1, pQF)

            'Snapping Feature Class
            pParam = pinputParameters.Element(1)
            pSnapInputs = pParam.Value

            'Need to check if Variable is being passed through unpack.
            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            pGPUtilities.DecodeFeatureLayer(pSnapInputs, pInputFeatureClass2, pQF)

            'Output FC.
            pParam = pinputParameters.Element(2)
            pSnapInputs = pParam.Value

            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            ' The output path text becomes the target for the snapper and appears in the warning
            ' and error messages.
            Dim sPath4 As String = pSnapInputs.GetAsText


            Dim pGPEnv As IGeoProcessorSettings
            ' The environment manager is cast to IGeoProcessorSettings only to read the overwrite
            ' setting.
            pGPEnv = envMgr

            'Get Name
            Dim pOutVal As IGPValue = Nothing
            ' An existing output with overwrite off ends the run with an error before any work;
            ' with overwrite on it is only marked for deletion here.
            If pGPUtilities.Exists(pSnapInputs) Then
                ' With overwrite enabled, the existing output is deleted before snapping, once the
                ' checks below have passed, and a warning is logged.
                If pGPEnv.OverwriteOutput = True Then
                    pOutVal = pSnapInputs
                Else

                    message.AddError(2, String.Concat(sPath4, ResourceLoader.GetString(153605)))
                    Exit Sub
                End If
            End If


            '3 Weed Tolerance
            pParam = pinputParameters.Element(3)
            pSnapInputs = pParam.Value
            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            ' The tolerance text is converted to Double, and text that cannot be converted throws
            ' into the catch block.
            Dim WeedTolerance As Double = CType(pSnapInputs.GetAsText, Double)

            '4 extra option dropdown
            'Append Features
            pParam = pinputParameters.Element(4)
            pSnapInputs = pParam.Value
            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            AppendOption = pSnapInputs.GetAsText
            ' Only the first lowercase match turns on appending; the replace value and any other
            ' text both lead to the Snap call below.
            If LCase(AppendOption) = ResourceLoader.GetString(59587) Then
                'Append Features.
                bAppendFeatures = True
                OutFieldOption = ResourceLoader.GetString(54356)
            ElseIf LCase(AppendOption) = ResourceLoader.GetString(59600) Then
                'Replace Features.
                bAppendFeatures = False
                OutFieldOption = ResourceLoader.GetString(54356)
            Else
                'Configured Output Fields
                bAppendFeatures = False
                OutFieldOption = ResourceLoader.GetString(54356)

            End If

            pParam = pinputParameters.Element(5)
            pSnapInputs = pParam.Value

            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            ' The cast to IGPBoolean fails and goes to the catch block if the value is not a
            ' boolean.
            pR = pSnapInputs


            bAddFrameWorkFields = pR.Value


            pParam = pinputParameters.Element(6)
            pSnapInputs = pParam.Value

            If TypeOf pSnapInputs Is IGPVariable Then
                pSnapInputs = pGPUtilities.UnpackGPValue(pSnapInputs)
            End If
            pR = pSnapInputs


            bAddSpatialFrameWorkFields = pR.Value

            ' These table entries must add up to exactly 10; otherwise a license failure is
            ' reported and the run ends without adding anything to the tool messages.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ReportLicenseFailure(ResourceLoader.GetString(148))
                Exit Sub

            End If

            ' A second license gate checks the stored key; on failure the run ends the same way.
            If KeyTable.ValidateKey(KeyTable.GetKey()) = False Then
                NativeMethods.ReportLicenseFailure(ResourceLoader.GetString(148))
                Exit Sub

            End If

            ' The existing output is deleted only after both license checks pass, so a failed
            ' check leaves it untouched.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sPath4 & ResourceLoader.GetString(153542))
                pGPUtilities.Delete(pOutVal)
            End If

            Dim sErrorMessage As String = ResourceLoader.GetString(155425)

            Dim sProcessString As String = DisplayName

            ' Once the progress dialog is open, bProgressShown lets the catch block close it again
            ' if snapping throws.
            DialogHelper.UpdateProgress(ResourceLoader.GetString(155480), sProcessString, True)
            bProgressShown = True

            If bAppendFeatures Then
                ' SnapAppend is reached only when appending is on, so its last argument is always
                ' True here.
                pOutputFeatureClass = PolygonSnapper.SnapAppend(pInputFeatureClass1, pInputFeatureClass2, sPath4, WeedTolerance, bAddFrameWorkFields, bAddSpatialFrameWorkFields, bAppendFeatures)
            Else
                ' Snap also receives the raw option text and a final False argument.
                pOutputFeatureClass = PolygonSnapper.Snap(pInputFeatureClass1, pInputFeatureClass2, sPath4, WeedTolerance, bAddFrameWorkFields, bAddSpatialFrameWorkFields, bAppendFeatures, AppendOption, False)
            End If

            ' A Nothing result counts as failure: an error is logged, and the dialog shows one
            ' more status before it is closed with False.
            If pOutputFeatureClass Is Nothing Then
                message.AddError(2, String.Concat(ResourceLoader.GetString(153836), sProcessString, sErrorMessage))
                DialogHelper.UpdateProgress(ResourceLoader.GetString(54021), sProcessString, True)
                DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' On success the dialog shows a final status and is then closed the same way as on
            ' failure.
            DialogHelper.UpdateProgress(ResourceLoader.GetString(54127), sProcessString, True)
            DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            ' Exceptions become one error holding Err.Description, and the progress dialog is
            ' closed only if it was opened.
            message.AddError(2, (String.Concat(ResourceLoader.GetString(158571), Err.Description)))
            If bProgressShown Then DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)
            Exit Sub
        End Try


    End Sub

End Class
End Namespace
