' Defines a geoprocessing tool that reads a point feature layer, an output feature class path and
' a non-negative number, and passes them to PointConnectionTools.FindClosestPoints. ParameterInfo
' defines the three parameters in a fixed order, and both Validate and Execute address them by
' index 0, 1 and 2. Validate caches those definitions in a field, runs the framework's own checks,
' and then adds its own: it describes the output schema and rejects a negative number. Execute
' unpacks the live values, checks overwrite and licensing, deletes any existing output, and then
' runs the search while it updates progressor labels. Both methods reuse the pGPPoint field as
' scratch space for whichever value they are examining.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Management
Imports System.Security.Cryptography
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ETGWCommonApp
Imports NorlaTro
Imports System.Windows.Forms
Imports App

Namespace JalneVik
Public Class LORBEVANFindClosestPoint
    Implements IGPFunction
    Implements IGPToolBackground


    ''' <summary>
    ''' Scratch slot written by both Validate and Execute for the parameter being examined; between
    ''' calls it holds only the last value unpacked, so nothing should read it as tool state.
    ''' </summary>
    Private pGPPoint As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call; Execute declares a local of the
    ''' same name that shadows this field.
    ''' </summary>
    Private [paramArray] As IArray
    ''' <summary>
    ''' Helper that unpacks and packs parameter values, checks whether data exists, decodes layers
    ''' and deletes outputs.
    ''' </summary>
    Private gp As New GPUtilities


    ''' <summary>
    ''' The getter always defers to NativeMethods, and the setter discards any value assigned to it.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.GetCanRunInBackground()
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Also read by Execute, which puts this name in its progressor labels and failure messages.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Dim strDisplayName As String = ResourceLoader.GetString(51839)
            Return (strDisplayName)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Dim aName As String = ResourceLoader.GetString(7424)

            Return (aName)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property


    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateToolName(141), IName)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get

            Return (1530)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Dim strHelpFile As String = ""
            ' The concatenation adds no separator, so the resource string must begin with whatever
            ' separator the directory path needs.
            strHelpFile = My.Application.Info.DirectoryPath + ResourceLoader.GetString(127195)

            Return (strHelpFile)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Dim aMetadataFile As String = ResourceLoader.GetString(156008)

            Return (aMetadataFile)
        End Get
    End Property


    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Dim pReturn As Object = Nothing
        Return (pReturn)
    End Function


    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        Return (KeyTable.IsToolLicensed())

    End Function


    ''' <summary>
    ''' Builds a new array on every call, so Validate keeps its first result. If anything throws,
    ''' the property returns Nothing, and Validate then fails on Count and lands in its Catch.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try

                Dim aParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim aGPParam As IGPParameterEdit
                Dim aFeatureClassDom As IGPFeatureClassDomain


                aGPParam = New GPParameter
                aFeatureClassDom = New GPFeatureClassDomain
                ' Restricts the input layer to point geometry.
                aFeatureClassDom.AddType(esriGeometryType.esriGeometryPoint)

                aGPParam.DataType = New GPFeatureLayerType
                aGPParam.Domain = aFeatureClassDom
                aGPParam.Value = New GPFeatureLayer
                aGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                aGPParam.DisplayName = ResourceLoader.GetString(153949)
                aGPParam.Name = ResourceLoader.GetString(153976)
                aGPParam.Enabled = True
                aGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                aParamArray.Add(aGPParam)


                aGPParam = New GPParameter
                aGPParam.DataType = New DEFeatureClassType
                aGPParam.Value = New DEFeatureClass
                aGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                aGPParam.DisplayName = ResourceLoader.GetString(154003)
                aGPParam.Name = ResourceLoader.GetString(154044)
                aGPParam.Enabled = True
                aGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                aParamArray.Add(aGPParam)

                aGPParam = New GPParameter
                aGPParam.DataType = New GPDoubleType
                aGPParam.Value = New GPDouble
                aGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                aGPParam.DisplayName = ResourceLoader.GetString(154567)
                aGPParam.Enabled = True
                aGPParam.Name = ResourceLoader.GetString(154723)
                aGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                aParamArray.Add(aGPParam)


                Return (aParamArray)
            Catch
                Return (Nothing)
            End Try
        End Get
    End Property



    ''' <summary>
    ''' Validation runs the generic framework checks and then applies per-index rules. It may
    ''' rewrite the output parameter value so that the framework knows the schema that Execute will
    ''' produce.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim msgs As IGPMessages = New GPMessages

        Try
            NativeMethods.InitializeDocument()

            If [paramArray] Is Nothing Then
                [paramArray] = CType(ParameterInfo, IArray)
            End If

            ' The framework fills msgs with one message per parameter index; the custom checks
            ' below replace entries at those same indexes.
            msgs = gp.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To [paramArray].Count - 1
                Dim promptParam As IGPParameter = CType([paramArray].Element(i), IGPParameter)
                Dim promptParamValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                ' Reading the actual value out of the parameter lets the checks below see text and
                ' existence rather than the parameter wrapper.
                pGPPoint = gp.UnpackGPValue(promptParamValue)
                Dim msg As IGPMessage = msgs.GetMessage(i)

                ' Unset parameters are skipped, so a half-filled dialog raises no custom errors.
                If Not pGPPoint.IsEmpty Then

                    If (i = 0) Then
                        'check to make sure that the value exists, if not don't check anything else
                        If gp.Exists(pGPPoint) Then
                            Dim pathText As String = pGPPoint.GetAsText
                            If pathText.Contains(ResourceLoader.GetString(53818)) Then
                                pathText = PathNormalizer.Normalize(pathText)
                            End If
                        End If
                    ElseIf (i = 1) Then
                        Dim pathText As String = pGPPoint.GetAsText
                        If pathText.Contains(ResourceLoader.GetString(53818)) Then
                            pathText = PathNormalizer.Normalize(pathText)
                        End If
                        ' The schema is described only when an object name can be extracted from
                        ' the path; otherwise the output value is left untouched.
                        Dim fClass As String = FieldHelper.GetObjectName(pathText)

                        If fClass <> String.Empty Then
                            'must create fields for the output feature class. 
                            Dim dePointsFields As IFields = New Fields
                            Dim dePointsField As IField
                            Dim dePointsFieldsEdit As IFieldsEdit
                            dePointsFieldsEdit = dePointsFields
                            Dim iElem As Long
                            iElem = dePointsFieldsEdit.FindField(ResourceLoader.GetString(54745))
                            If iElem = -1 Then
                                dePointsField = New Field
                                Dim dePointsFieldEdit As IFieldEdit = CType(dePointsField, IFieldEdit)
                                dePointsFieldEdit.Name_2 = ResourceLoader.GetString(54745)
                                dePointsFieldEdit.Type_2 = esriFieldType.esriFieldTypeGeometry
                                dePointsFieldsEdit.AddField(dePointsField)
                            End If
                            iElem = dePointsFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            If iElem = -1 Then
                                dePointsField = New Field
                                Dim dePointsFieldEdit As IFieldEdit = CType(dePointsField, IFieldEdit)
                                dePointsFieldEdit.Name_2 = ResourceLoader.GetString(64580)
                                dePointsFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger
                                dePointsFieldsEdit.AddField(dePointsField)
                            End If
                            iElem = dePointsFieldsEdit.FindField(ResourceLoader.GetString(64812))
                            If iElem = -1 Then
                                dePointsField = New Field
                                Dim dePointsFieldEdit As IFieldEdit = CType(dePointsField, IFieldEdit)
                                dePointsFieldEdit.Name_2 = ResourceLoader.GetString(64812)
                                dePointsFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger
                                dePointsFieldsEdit.AddField(dePointsField)
                            End If

                            iElem = dePointsFieldsEdit.FindField(ResourceLoader.GetString(64635))
                            If iElem = -1 Then
                                dePointsField = New Field
                                Dim dePointsFieldEdit As IFieldEdit = CType(dePointsField, IFieldEdit)
                                dePointsFieldEdit.Name_2 = ResourceLoader.GetString(64635)
                                dePointsFieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble
                                dePointsFieldsEdit.AddField(dePointsField)
                            End If

                            'clone the data element into an empty feature class description, then set its shape type and fields.
                            Dim dPointsDE As IClone = CType(pGPPoint, IClone)
                            Dim dPointsGPValue As IGPValue = CType(dPointsDE.Clone, IGPValue)
                            Dim dPointsGDS As IDEFeatureClass = CType(dPointsGPValue, IDEFeatureClass)
                            ' The output is declared as polyline even though the input is
                            ' restricted to points.
                            dPointsGDS.ShapeType = esriGeometryType.esriGeometryPolyline
                            Dim dPointsTable = CType(dPointsGDS, IDETable)
                            dPointsTable.Fields = dePointsFields

                            dPointsGPValue = CType(dPointsTable, IGPValue)
                            ' Packing the edited copy back into the parameter value is what
                            ' exposes the shape type and fields to the framework.
                            gp.PackGPValue(dPointsGPValue, promptParamValue)
                        End If
                    ElseIf (i = 2) Then
                        ' For example, -5 replaces the message at index 2 with an error, while 0
                        ' or 3.5 passes. Text that cannot convert to Double throws, and the Catch
                        ' then reports it.
                        If CType(pGPPoint.GetAsText, Double) < 0 Then
                            msgs.ReplaceError(i, 2, promptParam.DisplayName + ResourceLoader.GetString(153445))
                        End If

                    End If
                End If
            Next i

            Return msgs

        Catch

            ' Any exception in validation becomes a single error message that wraps the runtime
            ' error description.
            msgs.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return (msgs)
        End Try

    End Function


    ''' <summary>
    ''' Execution reads the parameters by the same indexes that ParameterInfo defines. It leaves
    ''' existing output in place until every check has passed, and it reports failures through
    ''' message rather than by throwing.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        Dim pInFeatureClass As IFeatureClass = Nothing

        Dim bProgressOpen As Boolean = False
        Try
            ' A local array holds the live values; the field keeps the cached definitions.
            Dim [paramArray] As IArray = paramvalues

            'get the Function arguments that were specified in the function dialog box
            Dim paramvar As IGPParameter = CType([paramArray].Element(0), IGPParameter)
            pGPPoint = paramvar.Value

            Dim OutputFeatureClass As String
            Dim checkDouble As Double


            ' A value bound to a model variable must be unpacked before it can be decoded or read
            ' as text.
            If TypeOf pGPPoint Is IGPVariable Then
                pGPPoint = gp.UnpackGPValue(pGPPoint)
            End If

            ' Resolves the layer into its feature class through the ByRef argument; the third
            ' argument is not needed here.
            Call gp.DecodeFeatureLayer(pGPPoint, pInFeatureClass, Nothing)


            paramvar = CType([paramArray].Element(1), IGPParameter)
            pGPPoint = paramvar.Value
            If TypeOf pGPPoint Is IGPVariable Then
                pGPPoint = gp.UnpackGPValue(pGPPoint)
            End If
            OutputFeatureClass = pGPPoint.GetAsText

            ' Get the GP Environment settings
            Dim gpEnvironmentMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)


            'if the output already exists then try to delete it. 
            Dim pOutVal As IGPValue = Nothing
            ' Deletion is deferred by remembering the value in pOutVal. If overwriting is off, the
            ' tool reports an error and exits before it reads the numeric parameter.
            If gp.Exists(pGPPoint) Then
                If gpEnvironmentMgr.OverwriteOutput = True Then
                    pOutVal = pGPPoint
                Else
                    message.AddError(2, OutputFeatureClass + ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            paramvar = CType([paramArray].Element(2), IGPParameter)
            pGPPoint = paramvar.Value
            If TypeOf pGPPoint Is IGPVariable Then
                pGPPoint = gp.UnpackGPValue(pGPPoint)
            End If

            ' This value is passed unchanged as the third argument of FindClosestPoints; Validate
            ' has already rejected negatives.
            checkDouble = CType(pGPPoint.GetAsText, Double)

            ' Unless twice table entry 5 plus entries 2 and 9 equals 10, the tool shows a message
            ' and stops, so the existing output survives.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                Dim rStr As Boolean = NativeMethods.ShowReasonMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A failed license code check also stops the tool before anything is deleted.
            If KeyTable.CheckLicenseCode(KeyTable.GetLicenseCode()) = False Then
                NativeMethods.ShowReasonMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Reached only after both checks pass, and the warning is logged before the old output
            ' is removed.
            If pOutVal IsNot Nothing Then
                message.AddWarning(OutputFeatureClass + ResourceLoader.GetString(153542))
                gp.Delete(pOutVal)
            End If

            Dim strEmpty As String = String.Empty
            Dim strDisplayName As String = DisplayName
            Dim bLabelSet As Boolean = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54010), strDisplayName, True)
            ' The flag tells the Catch whether a progressor label has to be closed.
            bProgressOpen = True

            ' A Nothing result is the only failure signal checked here; it is reported as an
            ' error, and the progressor is then closed.
            Dim pOutFeatureClass As IFeatureClass = PointConnectionTools.FindClosestPoints(pInFeatureClass, OutputFeatureClass, checkDouble)

            If pOutFeatureClass Is Nothing Then
                ' strEmpty is always empty, so the message is the resource text followed by the
                ' display name.
                message.AddError(2, ResourceLoader.GetString(153836) + strDisplayName + strEmpty)
                bLabelSet = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54021), strDisplayName, True)
                bLabelSet = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                bLabelSet = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54127), strDisplayName, True)
                DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), "", False)
            End If


        Catch
            ' Any exception, including a failed conversion of the numeric text, becomes an error,
            ' and the progressor is closed only if it was opened.
            message.AddError(2, ResourceLoader.GetString(154818) + Err.Description)
            If bProgressOpen Then DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub



End Class
End Namespace
