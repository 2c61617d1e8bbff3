' Defines a geoprocessing tool that copies the features of a polyline, polygon or multipoint layer
' into an output feature class. ParameterInfo builds a two-entry list with the input layer at
' index 0 and the output feature class at index 1, and both Validate and Execute read values by
' those positions. Validate first runs the framework's standard checks. It then declares the
' output's schema ahead of the run: polygon shape, the input's converted fields, and one extra
' double field. Execute resolves the input feature class, handles an existing output under the
' overwrite setting, and runs two license gates. It then hands the copy to
' FeatureClassBuilder2.CopyFeatures and reports through GP messages and DialogHelper calls.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.AnalysisTools
Imports Microsoft.Win32
Imports App

Namespace JalneVik

    ''' <summary>
    ''' Implements IGPFunction for the tool contract and IGPToolBackground so the framework can ask
    ''' whether the tool may run in the background.
    ''' </summary>
    Public Class LORBEVANFeaturesToCircles
        Implements IGPFunction
        Implements IGPToolBackground


        ''' <summary>
        ''' Holds the most recently unpacked parameter value. Validate and Execute both overwrite
        ''' it, so its contents depend on whichever ran last.
        ''' </summary>
        Private pInputValue As IGPValue
        ''' <summary>
        ''' Parameter definitions, built from ParameterInfo on the first Validate call and reused
        ''' afterwards. Execute declares its own local of the same name instead.
        ''' </summary>
        Private pParameters As IArray
        ''' <summary>
        ''' Shared helper used to validate, unpack, pack, decode, test for existence and delete GP
        ''' values.
        ''' </summary>
        Private pGPUtilities As GPUtilities = New GPUtilitiesClass


        Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
            Get
                ' The answer comes from NativeMethods, and assigning the property has no effect
                ' because the setter does nothing.
                CanRunInBackground = NativeMethods.CanRunInBackground()
            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property


        Private ReadOnly Property IGPTool_Displayname() As String Implements IGPFunction.DisplayName
            Get
                'Set this to be the the Display Name that you want for your tool.
                IGPTool_Displayname = "Features To Circles..."
            End Get
        End Property

        Private ReadOnly Property IGPTool_FullName() As IName Implements IGPFunction.FullName
            Get
                IGPTool_FullName = CType(NameFactory.CreateToolName(75), IName)
            End Get
        End Property

        Private ReadOnly Property IGPTool_HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                'Enter the help ID of your tool's topic.
                IGPTool_HelpContext = 1055
            End Get
        End Property

        Private ReadOnly Property IGPTool_HelpFile() As String Implements IGPFunction.HelpFile
            Get
                'Enter the local file path to your tool's help file.
                IGPTool_HelpFile = My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        Private ReadOnly Property IGPTool_MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                'Select one of the UsageText xml documents, found in the ArcGIS system folder, that best 
                'describes your tool's usage. For example, if your tool includes two polygon input data 
                'set parameters, you may want to use the esriGPUsageText_InputPolygon.xml file as your 
                'usage instructions. This is the file that provides instructions on using a polygon tool.
                IGPTool_MetadataFile = "GPFeaturesToCircles.xml"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
            Get
                'Rename this to be the name that you want for your tool.
                IGPFunction_Name = "FeaturesToCircles"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
            Get
                'This tool has no dialog. Return Nothing.
                IGPFunction_DialogCLSID = Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
            'This tool does not have a renderer. Returned nothing. 
            IGPFunction_GetRenderer = Nothing
        End Function

        Private Function IGPFunction_isLicensed() As Boolean Implements IGPFunction.IsLicensed
            'If your tool is licensed, return true
            IGPFunction_isLicensed = KeyTable.IsLicensed()
        End Function

        Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Try
                    'Declare an array object that will hold your parameters: 
                    'one input feature layer and one output feature class.

                    Dim pParamArray As IArray = New ArrayClass
                    Dim pGPFeatureLayerDomain As IGPFeatureClassDomain
                    Dim pParam As IGPParameterEdit = New GPParameterClass
                    pGPFeatureLayerDomain = New GPFeatureClassDomainClass
                    ' The domain limits the input to polyline, polygon and multipoint layers, so
                    ' point layers are not offered.
                    pGPFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolyline)
                    pGPFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolygon)
                    pGPFeatureLayerDomain.AddType(esriGeometryType.esriGeometryMultipoint)

                    '---- input Features Layer ----

                    pParam.DataType = New GPFeatureLayerTypeClass
                    pParam.Domain = pGPFeatureLayerDomain
                    pParam.Value = New GPFeatureLayerClass
                    pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParam.DisplayName = "Input Features"
                    pParam.Name = "in_features:GPFeatureLayer"
                    pParam.Enabled = True
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired


                    ' The order of Add calls fixes the indexes: this input becomes element 0,
                    ' which Validate and Execute read by position.
                    pParamArray.Add(pParam)

                    '---- Output Feature Class ----

                    pParam = New GPParameterClass
                    ' The output is a data-element feature class. Validate later replaces its
                    ' schema with a polygon shape type and derived fields.
                    pParam.DataType = New DEFeatureClassTypeClass
                    pParam.Value = New DEFeatureClassClass
                    pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParam.DisplayName = "Output Feature Class"
                    pParam.Name = "out_feature_class"
                    pParam.Enabled = True
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Becomes element 1, the output slot.
                    pParamArray.Add(pParam)

                    'set return value

                    IGPFunction_ParameterInfo = pParamArray
                Catch
                    ' Any exception while building the list yields Nothing, so callers get no
                    ' parameter list rather than a partial one.
                    IGPFunction_ParameterInfo = Nothing
                End Try
            End Get
        End Property

        Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
            Dim pMessage As IGPMessage
            Dim pMessages As IGPMessages = New GPMessagesClass
            Dim pGPParam As IGPParameter

            Dim pFeatureClass As IFeatureClass = Nothing
            Dim pGPParam2 As IGPParameter

            Try
                NativeMethods.InitializeApplication()
                If pParameters Is Nothing Then
                    pParameters = IGPFunction_ParameterInfo
                End If
                ' Standard validation runs first. Its messages are indexed like the parameters, so
                ' message i belongs to parameter i, which ReplaceError relies on below.
                pMessages = pGPUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

                Dim i As Integer
                For i = 0 To pParameters.Count - 1
                    pGPParam = pParameters.Element(i)
                    pGPParam2 = paramvalues.Element(i)
                    pInputValue = pGPUtilities.UnpackGPValue(pGPParam2)
                    pMessage = pMessages.GetMessage(i)
                    ' Empty values are skipped, so an unset output gets no derived schema.
                    If pInputValue.IsEmpty = False Then
                        If i = 0 Then
                            If pGPUtilities.Exists(pInputValue) Then
                                Dim sInFileName As String = pInputValue.GetAsText()
                                If sInFileName.Contains("\") Then
                                    sInFileName = PathNormalizer.GetFileNameFromPath(sInFileName)
                                End If
                            End If
                        ElseIf i = 1 Then

                            Dim sOutFileName As String = pInputValue.GetAsText()
                            If sOutFileName.Contains("\") Then
                                sOutFileName = PathNormalizer.GetFileNameFromPath(sOutFileName)
                            End If
                            ' The returned label chooses how the input fields are converted. An
                            ' empty label leaves the output schema untouched.
                            Dim geodatabasePath As String = FieldHelper.GetGeodatabasePath(sOutFileName)
                            If geodatabasePath <> String.Empty Then

                                'get input geodatabase fc
                                Dim pGPParamIn As IGPParameter = paramvalues.Element(0)
                                Dim pgpInFC As IGPValue = pGPUtilities.UnpackGPValue(pGPParamIn)
                                Dim inputFCDeTable As IDETable = pGPUtilities.DecodeDETable(pgpInFC)
                                ' If the input cannot be decoded as a data-element table, the loop
                                ' stops and the output keeps its current schema.
                                If inputFCDeTable Is Nothing Then
                                    Exit For
                                End If

                                Dim deFeatureClass2 As IDEFeatureClass = CType(inputFCDeTable, IDEFeatureClass)

                                'get input fields and clone them
                                Dim pFieldsEdit As IFieldsEdit = CType(inputFCDeTable.Fields, IFieldsEdit)
                                ' The fields are cloned so that conversion and the added field do
                                ' not alter the input's own field collection.
                                Dim clone As IClone = CType(pFieldsEdit, IClone)
                                Dim fieldsClone As IFieldsEdit 'of type IFields
                                fieldsClone = CType(clone.Clone, IFieldsEdit)
                                Dim pFields As IFields = Nothing
                                ' Each geodatabase kind has its own conversion helper. For file
                                ' and personal geodatabases the target workspace is checked first.
                                If geodatabasePath = "Geodatabase" Then
                                    pFields = FieldHelper.GeoDBGetFields(CType(fieldsClone, IFields), Nothing)
                                ElseIf geodatabasePath = "File Geodatabase" Or geodatabasePath = "Personal Geodatabase" Then
                                    Dim bIsValid As Boolean = True
                                    ' When CheckOutputWorkspace returns True and clears bIsValid,
                                    ' the output's message becomes an error and validation stops.
                                    If FieldHelper.CheckOutputWorkspace(sOutFileName, bIsValid) Then
                                        If Not bIsValid Then
                                            pMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    pFields = FieldHelper.FileGeoDBGetFields(CType(fieldsClone, IFields))
                                Else
                                    ' Any other non-empty label is rejected with an error on the
                                    ' output parameter.
                                    pMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                                End If

                                ' If a helper returns Nothing, the unconverted clone is kept.
                                If Not pFields Is Nothing Then
                                    fieldsClone = CType(pFields, IFieldsEdit)
                                End If

                                ' Adds a double field named by the resource string unless one of
                                ' that name already exists, so repeated validations do not add it
                                ' twice.
                                Dim nIndex As Long = fieldsClone.FindField(ResourceLoader.GetString(87631))
                                If nIndex = -1 Then
                                    Dim pField As IFieldEdit
                                    pField = New FieldClass
                                    pField.Name = ResourceLoader.GetString(87631)
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    fieldsClone.AddField(pField)
                                End If

                                ' The output value is cloned, typed as polygon, given the derived
                                ' fields and packed back into the parameter. This lets the
                                ' framework and downstream tools see the output schema before
                                ' Execute runs.
                                Dim clone_Output As IClone = CType(pInputValue, IClone)
                                Dim pgpOutFC As IGPValue = CType(clone_Output.Clone, IGPValue)
                                Dim deFeatureClass As IDEFeatureClass = CType(pgpOutFC, IDEFeatureClass)
                                deFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                                Dim deTable As IDETable = CType(deFeatureClass, IDETable)
                                deTable.Fields = fieldsClone
                                pgpOutFC = CType(deTable, IGPValue)
                                pGPUtilities.PackGPValue(pgpOutFC, pGPParam2)
                            End If
                        End If
                    End If

                Next i
                IGPFunction_Validate = pMessages


            Catch
                ' Any exception adds one error after the messages gathered so far, with the
                ' exception text between two resource strings, and those messages are still
                ' returned.
                pMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
                IGPFunction_Validate = pMessages
            End Try
        End Function

        Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
            Dim nameInputFeatureClass As IFeatureClass = Nothing
            Dim bProgressOpen As Boolean = False
            Try
                ' This local shadows the cached field. Runtime values are read by position: 0 is
                ' the input and 1 is the output.
                Dim pParameters As IArray = paramvalues

                Dim pGPParam As IGPParameter
                pGPParam = pParameters.Element(0)
                pInputValue = pGPParam.Value

                ' Values passed as variables are unpacked to their underlying value before use.
                If TypeOf pInputValue Is IGPVariable Then pInputValue = pGPUtilities.UnpackGPValue(pInputValue)

                Dim pDEFeatureLayerQueryfilter As IQueryFilter = Nothing
                ' Fills nameInputFeatureClass and the layer's query filter from the input value.
                pGPUtilities.DecodeFeatureLayer(pInputValue, nameInputFeatureClass, pDEFeatureLayerQueryfilter)
                pGPParam = pParameters.Element(1)
                pInputValue = pGPParam.Value
                If TypeOf pInputValue Is IGPVariable Then pInputValue = pGPUtilities.UnpackGPValue(pInputValue)
                Dim sOutFeatureClass As String = pInputValue.GetAsText
                Dim pGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                Dim pOutVal As IGPValue = Nothing
                ' An existing output is only remembered here. It is deleted after the license
                ' gates pass, so a failed gate leaves it in place. Without the overwrite setting
                ' the tool stops with an error.
                If pGPUtilities.Exists(pInputValue) Then
                    If pGPSettings.OverwriteOutput Then
                        pOutVal = pInputValue
                    Else
                        message.AddError(2, sOutFeatureClass & " output exists; cannot overwrite")
                        Exit Sub
                    End If
                End If

                ' The first entry doubled plus the other two must total 10. Any other total shows
                ' resource message 148 and stops before anything is deleted.
                If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                    Dim bShown As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' Second gate: the license manager keycode must validate, with the same message
                ' and exit otherwise.
                If Not KeyTable.LicenseManagerKeycodeValid(KeyTable.LicenseManagerKeycode()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' Removal is reported as a warning before the existing output is deleted.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(sOutFeatureClass & " output exists; removing")
                    pGPUtilities.Delete(pOutVal)
                End If

                Dim sErrorSuffix As String = ResourceLoader.GetString(155425)
                Dim sCaption As String = IGPTool_Displayname
                Dim sButtons As String = ResourceLoader.GetString(155480)
                Dim sNvp_Buttons As Boolean = True
                Dim sMessage As String
                ' First dialog call. bProgressOpen is set right after it, so the Catch knows the
                ' closing call is due.
                Dim eBtnBase As Boolean = DialogHelper.ShowMyMessageBox(sButtons, sCaption, sNvp_Buttons)
                bProgressOpen = True
                ' Copies the input class to the output path with three resource-string arguments
                ' and 0.0. A Nothing result is treated as a failed copy.
                Dim outfc As IFeatureClass = FeatureClassBuilder2.CopyFeatures(nameInputFeatureClass, sOutFeatureClass, ResourceLoader.GetString(54199), ResourceLoader.GetString(55537), ResourceLoader.GetString(55550), 0.0)


                ' On failure the error goes to the GP messages, then two dialog calls follow. The
                ' second passes resource 54036, empty text and False, the same closing call the
                ' success path and the Catch make.
                If outfc Is Nothing Then
                    message.AddError(2, "Error Copying Features... exiting. " & sCaption & sErrorSuffix)
                    sButtons = ResourceLoader.GetString(54021)
                    sNvp_Buttons = True
                    DialogHelper.ShowMyMessageBox(sButtons, sCaption, sNvp_Buttons)
                    sButtons = ResourceLoader.GetString(54036)
                    sMessage = ""
                    sNvp_Buttons = False
                    Dim reloadret As Boolean = DialogHelper.ShowMyMessageBox(sButtons, sMessage, sNvp_Buttons)

                    Exit Sub
                End If

                ' The success path ends with two dialog calls that mirror the failure path,
                ' closing with the same 54036 call.
                sMessage = ResourceLoader.GetString(54127)
                sNvp_Buttons = True
                Dim reloadret1 As Boolean = DialogHelper.ShowMyMessageBox(sMessage, sCaption, sNvp_Buttons)
                sMessage = ResourceLoader.GetString(54036)
                sButtons = ""
                sNvp_Buttons = False
                DialogHelper.ShowMyMessageBox(sMessage, sButtons, sNvp_Buttons)
            Catch
                ' Exceptions become a GP error carrying the exception text. The closing dialog
                ' call is made only if the opening call was reached.
                message.AddError(2, ResourceLoader.GetString(173142) & Err.Description)
                If bProgressOpen Then DialogHelper.ShowMyMessageBox(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub

    End Class

End Namespace
