' Defines a geoprocessing tool that takes a polygon feature layer and writes a new feature class
' built by a grid-generation helper, with optional spacing, layout type, total extent length and
' input and output ID fields. ParameterInfo fixes seven parameters in a set order, and Validate
' and Execute read values purely by those indexes. Validate caches the definitions once, runs the
' framework's standard checks, then rewrites the output parameter's schema from the input fields.
' Execute reads every value, applies fallback rules, checks licensing, deletes an existing output
' only when overwriting is allowed, and reports progress through a status dialog it always tries
' to close.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports System
Imports App

Namespace JalneVik
Public Class LORBEVANPointGridsInPolygons
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch holder shared by Validate and Execute, overwritten for each parameter read; its
    ''' value after a call carries no meaning.
    ''' </summary>
    Dim pDTValue As IGPValue
    ''' <summary>
    ''' Validate fills this once from ParameterInfo. Execute reads the runtime parameter values
    ''' from a local array.
    ''' </summary>
    Dim pArray2 As IArray
    ''' <summary>
    ''' Created once per tool instance and reused by both Validate and Execute for unpacking,
    ''' existence checks, deletion and packing of values.
    ''' </summary>
    Dim pGPUtilities2 As GPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The setter ignores its value, so background capability is decided only by this
            ' native call.
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(44641)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.AGPFullname(118)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1096
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Built by appending a resource string to the application directory path, so it
            ' depends on that path's trailing separator.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(189581)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(6491)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing here is only the basic KeyTable check; Execute adds a second, stricter check
        ' before writing output.
        Return KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' One UID instance is shared as the control CLSID of both field parameters, indexes 3
            ' and 6.
            Dim pUID As UID = New UIDClass
            ' Any exception while building returns Nothing; Validate then leaves its cache empty
            ' and retries on its next call, reporting the failure through its own catch.
            Try
                pUID.Value = ResourceLoader.GetString(152444)
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                ''' Input Polygon Feature
                Dim pParam01 As IGPParameterEdit = New GPParameter

                Dim pGPFClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Restricting the domain to polygons means only polygon layers are offered for
                ' index 0.
                pGPFClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pParam01.DataType = New GPFeatureLayerType
                pParam01.Domain = CType(pGPFClassDomain, IGPDomain)
                pParam01.Value = New GPFeatureLayer
                pParam01.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam01.DisplayName = (ResourceLoader.GetString(153949))
                ' This name is also the dependency target of both field parameters, so changing it
                ' here without changing them breaks their field lists.
                pParam01.Name = ResourceLoader.GetString(153976)
                pParam01.Enabled = True
                pParam01.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam01)

                ''' Output point grid
                Dim pParamPolyResult As IGPParameterEdit = New GPParameter
                ' The output starts as an empty feature class value; Validate fills in its shape
                ' type and fields once a valid output path is given.
                pParamPolyResult.DataType = New DEFeatureClassType
                pParamPolyResult.Value = New DEFeatureClass
                pParamPolyResult.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamPolyResult.DisplayName = (ResourceLoader.GetString(154003))
                pParamPolyResult.Enabled = True
                pParamPolyResult.Name = ResourceLoader.GetString(154044)
                pParamPolyResult.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParamPolyResult)

                ''' Spacing
                Dim pParam05 As IGPParameterEdit = New GPParameter
                pParam05.DataType = New GPDoubleType
                pParam05.Value = New GPDouble
                pParam05.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam05.DisplayName = (ResourceLoader.GetString(189640))
                pParam05.Name = ResourceLoader.GetString(189687)
                pParam05.Enabled = True
                ' Optional: Execute turns an empty or non-numeric entry into 0 and then requires
                ' the input grid ID field instead.
                pParam05.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam05)

                ''' Input grid ID
                Dim pParam12 As IGPParameterEdit = New GPParameter
                pParam12.DataType = New FieldType
                Dim pGPFieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Only the four numeric field types are accepted, so text ID fields cannot be
                ' chosen.
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pParam12.Domain = pGPFieldDomain
                pParam12.Value = New Field
                pParam12.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam12.DisplayName = (ResourceLoader.GetString(173873))
                pParam12.Enabled = True
                ' The dependency on the input layer's parameter name makes the field choices come
                ' from that layer.
                pParam12.AddDependency(ResourceLoader.GetString(153976))
                pParam12.Name = ResourceLoader.GetString(173902)
                pParam12.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam12.ControlCLSID = pUID
                pArray.Add(pParam12)

                ''' Type of layout
                Dim pParamlayout As IGPParameterEdit = New GPParameter
                pParamlayout.DataType = New GPStringType
                pParamlayout.Value = New GPString
                pParamlayout.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamlayout.DisplayName = (ResourceLoader.GetString(189704))
                pParamlayout.Enabled = True
                ' DisplayName and Name use the same resource, so the parameter is addressed by its
                ' displayed text.
                pParamlayout.Name = (ResourceLoader.GetString(189704))
                pParamlayout.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                Dim pCodedValueDomainTS As IGPCodedValueDomain = New GPCodedValueDomain
                ' Each code equals its own label, so Execute receives exactly the displayed layout
                ' text and passes it through unchanged.
                pCodedValueDomainTS.AddStringCode(ResourceLoader.GetString(56010), ResourceLoader.GetString(56010))
                pCodedValueDomainTS.AddStringCode(ResourceLoader.GetString(61216), ResourceLoader.GetString(61216))
                pCodedValueDomainTS.AddStringCode(ResourceLoader.GetString(61237), ResourceLoader.GetString(61237))
                pCodedValueDomainTS.AddStringCode(ResourceLoader.GetString(61262), ResourceLoader.GetString(61262))

                pParamlayout.Domain = pCodedValueDomainTS
                pArray.Add(pParamlayout)

                ''' total extent length
                Dim pParam08 As IGPParameterEdit = New GPParameter
                pParam08.DataType = New GPDoubleType
                pParam08.Value = New GPDouble
                pParam08.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam08.DisplayName = (ResourceLoader.GetString(159485))
                pParam08.Name = ResourceLoader.GetString(159514)
                pParam08.Enabled = True
                ' Optional: Execute ignores this value whenever a valid output ID field is chosen.
                pParam08.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam08)

                ''' Output grid ID
                Dim pParam15 As IGPParameterEdit = New GPParameter
                pParam15.DataType = New FieldType
                Dim pGPFieldDomain2 As IGPFieldDomain = New GPFieldDomain
                pGPFieldDomain2.AddType(esriFieldType.esriFieldTypeDouble)
                pGPFieldDomain2.AddType(esriFieldType.esriFieldTypeInteger)
                pGPFieldDomain2.AddType(esriFieldType.esriFieldTypeSingle)
                pGPFieldDomain2.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pParam15.Domain = pGPFieldDomain2
                pParam15.Value = New Field
                pParam15.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam15.DisplayName = (ResourceLoader.GetString(179734))
                pParam15.Enabled = True
                ' Depends on the input layer too, so the output ID must name a field already
                ' present on the input.
                pParam15.AddDependency(ResourceLoader.GetString(153976))
                pParam15.Name = ResourceLoader.GetString(174441)
                pParam15.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam15.ControlCLSID = pUID
                pArray.Add(pParam15)


                ' The add order gives indexes 0 to 6 (input, output, spacing, input ID, layout,
                ' total length, output ID) that Validate and Execute hard-code.
                Return pArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks, then for the output parameter builds a described feature class
    ''' from a copy of the input fields so downstream tools see the result schema before Execute
    ''' runs.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iIndex As Integer
        Dim pDFeatureClass As IFeatureClass = Nothing
        Dim pDTMessage As IGPMessage
        Dim ptblVal As String
        Dim pDTMessages As IGPMessages = New GPMessagesClass()
        Dim pParam2, pParam3 As IGPParameter
        Dim sOutput As String = String.Empty
        Try
            NativeMethods.CheckLicenseNoF()
            ' Definitions are built once and kept in the field; later calls reuse them.
            If pArray2 Is Nothing Then pArray2 = ParameterInfo

            ' The returned messages are read by parameter index below, one per definition, and
            ' errors are written back into them by index.
            pDTMessages = pGPUtilities2.InternalValidate(pArray2, paramvalues, updateValues, True, envMgr)

            ' Definitions and runtime values are walked in parallel, so both arrays must have the
            ' same order and length.
            For iIndex = 0 To pArray2.Count - 1
                pParam2 = pArray2.Element(iIndex)
                pParam3 = paramvalues.Element(iIndex)
                pDTValue = pGPUtilities2.UnpackGPValue(pParam3)

                pDTMessage = pDTMessages.GetMessage(iIndex)

                ' Empty values get no extra checks and keep whatever the standard validation
                ' reported.
                If Not pDTValue.IsEmpty Then
                    If iIndex = 0 Then
                        If pGPUtilities2.Exists(pDTValue) Then
                            ptblVal = pDTValue.GetAsText
                            ' The normalized text is not used afterwards; this branch only checks
                            ' that the input exists.
                            If ptblVal.Contains(ResourceLoader.GetString(53818)) Then ptblVal = PathNormalizer.NormalizePath(ptblVal)
                        End If
                    ElseIf iIndex = 1 Then
                        Dim sOutPath As String = pDTValue.GetAsText
                        If sOutPath.Contains(ResourceLoader.GetString(53818)) Then sOutPath = PathNormalizer.NormalizePath(sOutPath)
                        ' An empty workspace type means the path is not recognised, and then the
                        ' output schema is left untouched.
                        Dim sOutWorkspaceType As String = FieldHelper.checkpath(sOutPath)
                        If sOutWorkspaceType <> String.Empty Then
                            Dim pInVal As IGPValue = pGPUtilities2.UnpackGPValue(paramvalues.Element(0))
                            Dim pDETable As IDETable = pGPUtilities2.DecodeDETable(pInVal)
                            ' Without a decodable input table no schema can be built, so the loop
                            ' stops and the messages so far are returned.
                            If pDETable Is Nothing Then Exit For
                            Dim pInFClass As IDEFeatureClass = pDETable
                            Dim outFieldsEdit As IFieldsEdit = pDETable.Fields
                            Dim pFieldsClone As IClone = outFieldsEdit
                            ' Working on a clone keeps the input layer's own field set unchanged
                            ' by the exclusions and additions below.
                            Dim cloneFieldsEdit As IFieldsEdit = pFieldsClone.Clone


                            Dim pFields As IFields = Nothing
                            ' The workspace type chooses how fields are filtered: one type is
                            ' filtered directly, two others first pass a shapefile writability
                            ' check, and any other type is rejected with an error on the output
                            ' parameter.
                            If sOutWorkspaceType = ResourceLoader.GetString(62093) Then
                                pFields = FieldHelper.excludeOutputfields(cloneFieldsEdit, Nothing)
                            ElseIf sOutWorkspaceType = ResourceLoader.GetString(66182) Or sOutWorkspaceType = ResourceLoader.GetString(62112) Then
                                Dim bNeedTest As Boolean = True
                                Dim ok As Boolean = FieldHelper.IsShapeFileWritable(sOutPath, bNeedTest)
                                If ok Then
                                    If Not bNeedTest Then
                                        ' The error is raised only when the check succeeds and
                                        ' reports that no further test is needed; otherwise
                                        ' filtering continues normally.
                                        pDTMessages.ReplaceError(iIndex, 2, pParam2.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pFields = FieldHelper.excludeOutputfields(cloneFieldsEdit)

                            Else
                                pDTMessages.ReplaceError(iIndex, 2, pParam2.DisplayName & ResourceLoader.GetString(155366))
                                ' Jumps past the loop to return straight away, so later parameters
                                ' are not processed after this error.
                                GoTo fine
                            End If
                            ' A Nothing result keeps the unfiltered clone rather than clearing the
                            ' fields.
                            If Not pFields Is Nothing Then cloneFieldsEdit = pFields

                            ' The integer ID field is added only when missing, so a second
                            ' validation of the same output does not add a duplicate.
                            Dim IDfldIx As Long = cloneFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            If IDfldIx = -1 Then
                                Dim fldIDout As IFieldEdit = New Field
                                fldIDout.Name = ResourceLoader.GetString(64580)
                                fldIDout.Type = esriFieldType.esriFieldTypeInteger
                                cloneFieldsEdit.AddField(fldIDout)
                            End If

                            'Clone the output value to describe the result
                            Dim pInput As IClone = pDTValue
                            ' The output value is cloned, marked as polygon and given the built
                            ' fields, then packed back into the runtime parameter so its
                            ' description replaces the empty one.
                            Dim outVal As IGPValue = pInput.Clone
                            Dim pDEClass As IDEFeatureClass = outVal
                            pDEClass.ShapeType = esriGeometryType.esriGeometryPolygon

                            pDETable = pDEClass
                            pDETable.Fields = cloneFieldsEdit

                            outVal = pDETable
                            pGPUtilities2.PackGPValue(outVal, pParam3)
                        End If
                    End If
                End If
            Next iIndex
fine:
            Return pDTMessages
        Catch ex As Exception
            ' Any failure during validation becomes a single error carrying the exception text,
            ' instead of escaping to the framework.
            pDTMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pDTMessages
        End Try
    End Function
    ''' <summary>
    ''' Reads the seven runtime values by index, resolves missing or invalid optional values, checks
    ''' overwrite and licensing, then creates the output through the grid helper and reports the
    ''' outcome to the message list and status dialog.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFClassinput As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try
            ' From here on, a local pArray2 holds the runtime values; the field keeps the definitions.
            Dim pArray2 As IArray = paramvalues

            '''Get Input Polygon
            Dim pParam01 As IGPParameter = pArray2.Element(0)
            pDTValue = pParam01.Value

            ' Model variables are unpacked so both direct values and values passed in from other
            ' tools are read the same way.
            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)
            Dim pFtlay As IGPValue = pDTValue
            ' The feature class comes back through the second argument; if decoding fails it stays
            ' Nothing and the FindField call below throws into the catch.
            pGPUtilities2.DecodeFeatureLayer(pFtlay, pFClassinput, Nothing)

            '''Get Output feature class
            pParam01 = pArray2.Element(1)
            pDTValue = pParam01.Value

            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)
            Dim strLayFolder As String = pDTValue.GetAsText
            Dim pGPSettings As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here; it is deleted later, after the license
            ' checks, so a failed check leaves it untouched.
            If pGPUtilities2.Exists(pDTValue) Then
                If pGPSettings.OverwriteOutput Then
                    pOutVal = pDTValue
                Else
                    ' With overwriting off, the run ends before any other parameter is read.
                    message.AddError(2, strLayFolder & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'Get input spacing
            Dim dblSpacing As Double
            pParam01 = pArray2.Element(2)
            pDTValue = pParam01.Value

            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)
            ' Empty or non-numeric text gives spacing 0, which means "not set" for the check
            ' below.
            If IsNumeric(pDTValue.GetAsText) = True Then
                dblSpacing = CType((pDTValue.GetAsText), Double)
            Else
                dblSpacing = 0
            End If

            pParam01 = pArray2.Element(3)
            pDTValue = pParam01.Value

            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)
            Dim strInputGridID As String = pDTValue.GetAsText
            ' A field name not found on the input is cleared, so a stale or mistyped name counts
            ' as no input grid ID.
            If pFClassinput.FindField(strInputGridID) = -1 Then
                strInputGridID = ""
            End If

            ' At least one of spacing or input grid ID must be usable; for example, empty spacing
            ' with a missing field gives 0 and an empty name, so the run stops with this error.
            If dblSpacing = 0 And strInputGridID = "" Then
                message.AddError(2, ResourceLoader.GetString(61342))
                Exit Sub
            End If

            ' user inputs

            Dim ptotalLength As Double
            Dim playout As String

            'Fill In Enumeration
            pParam01 = pArray2.Element(4)
            pDTValue = pParam01.Value
            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)
            playout = pDTValue.GetAsText

            pParam01 = pArray2.Element(5)
            pDTValue = pParam01.Value
            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)
            ' Option Strict Off lets the numeric text convert to Double implicitly here.
            If IsNumeric(pDTValue.GetAsText) Then
                ptotalLength = pDTValue.GetAsText
            Else
                ptotalLength = 0
            End If

            pParam01 = pArray2.Element(6)
            pDTValue = pParam01.Value
            If TypeOf pDTValue Is IGPVariable Then pDTValue = pGPUtilities2.UnpackGPValue(pDTValue)

            Dim pouIDfield As String = pDTValue.GetAsText
            ' A valid output ID field overrides total length: with field present and length 5, the
            ' length passed on becomes 0; with field absent, the name becomes empty and the length
            ' is kept.
            If pFClassinput.FindField(pouIDfield) <> -1 Then
                ptotalLength = 0
            Else
                pouIDfield = ""
            End If


            ' When this sum of table entries is not 10, or the next license check fails, the run
            ' ends after CheckNeedMem without adding an error message.
            If (2 * LookupTables.Offsets(5)) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bShown As Boolean = NativeMethods.CheckNeedMem(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If Not KeyTable.CheckLicense2(KeyTable.CheckAdvancedtheme()) Then
                NativeMethods.CheckNeedMem(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only now that all inputs and license checks have passed, and a
            ' warning records that the old output was replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strLayFolder & ResourceLoader.GetString(153542))
                pGPUtilities2.Delete(pOutVal)
            End If

            Dim sMessageEnd As String
            sMessageEnd = ResourceLoader.GetString(155425)
            Dim toolTitle As String
            toolTitle = DisplayName
            Dim statusText As String = ResourceLoader.GetString(155480)
            Dim bmp As Boolean = True
            DialogHelper.SetTextShow(statusText, toolTitle, bmp)
            ' Set right after the dialog opens so the catch only closes a dialog that was actually
            ' shown.
            bProgressOpen = True

            ' All resolved inputs go to the helper, which creates the output at the given path; a
            ' Nothing result is treated as failure.
            Dim pFclassoutput As IFeatureClass = FeatureClassFactory.CreateGridPolygonOfExtents(pFClassinput, strLayFolder, strInputGridID, dblSpacing, playout, ptotalLength, pouIDfield)

            If pFclassoutput Is Nothing Then
                ' On failure the error is logged, a failure status is shown, and the final call
                ' with an empty title and False closes the dialog.
                message.AddError(2, ResourceLoader.GetString(153836) & toolTitle & sMessageEnd)
                statusText = ResourceLoader.GetString(54021)
                bmp = True
                DialogHelper.SetTextShow(statusText, toolTitle, bmp)
                statusText = ResourceLoader.GetString(54036)
                toolTitle = ""
                bmp = False
                Dim ok3 As Boolean = DialogHelper.SetTextShow(statusText, toolTitle, bmp)
                Exit Sub
            End If

            ' Success shows a completion status, then the same closing call used on failure ends
            ' the dialog.
            statusText = ResourceLoader.GetString(54127)
            bmp = True
            Dim ok2 As Boolean = DialogHelper.SetTextShow(statusText, toolTitle, bmp)

            statusText = ResourceLoader.GetString(54036)
            toolTitle = ""
            bmp = False
            Dim ok4 As Boolean = DialogHelper.SetTextShow(statusText, toolTitle, bmp)


        Catch ex As Exception
            ' Any exception becomes an error with its text, and the dialog is closed only if it
            ' had been opened.
            message.AddError(2, ResourceLoader.GetString(179791) & Err.Description)
            If bProgressOpen Then DialogHelper.SetTextShow(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
