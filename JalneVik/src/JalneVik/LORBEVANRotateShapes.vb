' Implements a geoprocessing tool that builds an output feature class by passing an input layer,
' three numeric angle values and an optional point layer to App.BufferBuilder.TransformShapes. The
' framework reads ParameterInfo to get six positional parameters, calls Validate while they are
' edited, and then calls Execute with the final values. Validate and Execute both address
' parameters by index 0 to 5, so all three members must keep the same order. Validate also writes
' a derived schema into the output parameter, so later tools see the output's shape type and
' fields before the tool runs. The fields pFeatClassValue and pParameters are shared between
' calls, and pFeatClassValue is overwritten for each parameter read.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geoprocessor

Imports App

Imports ETGWCommonApp
Imports ETClasses
Imports NorlaTro
Imports Microsoft.Win32

Namespace JalneVik
''' <summary>
''' The fixed GUID and ClassInterfaceType.None expose the class to COM only through the interfaces
''' it implements, so the geoprocessing framework can create it by class ID.
''' </summary>
<GuidAttribute("EED30CEF-FD64-41f6-B515-AACB3E1FE585")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class LORBEVANRotateShapes
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, _
        ESRI.ArcGIS.Geoprocessing.IGPToolBackground
#Region "Class constant and member variables"

    ''' <summary>
    ''' Scratch holder for the parameter value currently being read; Validate and Execute both
    ''' overwrite it once per parameter, so it only means something right after it is assigned.
    ''' </summary>
    Private pFeatClassValue As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions; Validate fills it lazily from ParameterInfo on first use
    ''' and reuses it on later calls.
    ''' </summary>
    Private pParameters As IArray
    ''' <summary>
    ''' One GPUtilities instance per tool object, used for unpacking, decoding, existence checks,
    ''' packing and deleting values.
    ''' </summary>
    Private pGpUtilities As IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
#End Region

#Region "IGPToolBackground Custom Properties Members"
    
    ''' <summary>
    ''' The setter discards any assigned value, so the getter's answer always comes from
    ''' NativeMethods.IsBackgroundEnabled at the time it is read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
#End Region

#Region "IGPFunction Implementations"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            'return the display name for the function
            IGPFunction_DisplayName = GetResourceManager.GetString("LORBEVANRotateShapes_displayname")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The framework uses this name object to identify the tool; the number selects it
            ' through NameFactory.
            Return CType(NameFactory.GetFunctionName(129), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1113
        End Get
    End Property

    ''' <summary>
    ''' The application directory path and the resource text are joined with no separator added
    ''' between them.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            'return the help file that is used to support the function
            IGPFunction_HelpFile = My.Application.Info.DirectoryPath & GetResourceManager.GetString("LORBEVANRotateShapes_helpfile")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            'return the name of the metadata file for the function
            IGPFunction_MetadataFile = GetResourceManager.GetString("LORBEVANRotateShapes_metadatafile")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = GetResourceManager.GetString("LORBEVANRotateShapes_name")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'return the id of the dialog ui that should be used with the function
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        'The default renderer functionality will render the layer or table to be used as output
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same App.KeyTable.CheckLicence call that Execute repeats just before it deletes or
    ''' writes any output.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        'return true if the function is ready to run (e.g. has a valid license etc.)
        Return App.KeyTable.CheckLicence()

    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'Setup function parameters in this method
            'Parameters are and must always be in the same order as in the tool's metadata file
            Dim MyParams As IArray
            ' If creating any parameter throws, the whole array is discarded and Nothing is
            ' returned; Validate then fails when it reads pParameters.Count and reports that
            ' failure through its Catch block.
            Try
                MyParams = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit
                Dim pGPDomCol As IGPFeatureClassDomain

                '0-input: FeatureLayer
                pParam = New GPParameter
                ' Parameter 0 takes a feature layer, which Execute decodes into the input feature
                ' class.
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                pParam.DisplayName = GetResourceManager.GetString("LORBEVANTool_INPUT")
                pParam.Name = GetResourceManager.GetString("LORBEVANTool_INPUT")

                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                MyParams.Add(pParam)

                '1-output: Output Feature Class
                pParam = New GPParameter
                ' Parameter 1 is the output feature class; Validate replaces its value with a
                ' clone that carries the derived shape type and fields.
                pParam.DataType = New DEFeatureClassType()
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput

                pParam.DisplayName = GetResourceManager.GetString("LORBEVANTool_OUTPUT_FEATURECLASS")
                pParam.Name = GetResourceManager.GetString("LORBEVANTool_OUTPUT_FEATURECLASS")

                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                MyParams.Add(pParam)

                '2-input:Angle/Azimuth Field Name 
                pParam = New GPParameter
                ' Parameter 2 is typed as a double, and Execute converts its text into the Double
                ' it passes to TransformShapes.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetResourceManager.GetString("LORBEVANTool_RotateShapes_ANGLEAZIMUTHFIELD")
                pParam.Enabled = True
                pParam.Name = GetResourceManager.GetString("LORBEVANTool_RotateShapes_ANGLEAZIMUTHFIELD")
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                MyParams.Add(pParam)

                '3-input: Move Feature to Origin Layer
                pParam = New GPParameter
                ' The domain restricts parameter 3 to point feature classes; when it is left
                ' empty, Execute needs numeric values in parameters 4 and 5.
                pGPDomCol = New GPFeatureClassDomain
                pGPDomCol.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pGPDomCol
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                pParam.DisplayName = GetResourceManager.GetString("LORBEVANTool_RotateShapes_MOVEFEATUREORIGIN")
                pParam.Name = GetResourceManager.GetString("LORBEVANTool_RotateShapes_MOVEFEATUREORIGIN")

                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                MyParams.Add(pParam)

                '4-input:Angle Unit
                pParam = New GPParameter
                ' Parameters 4 and 5 are optional doubles; Execute checks each with IsNumeric, so
                ' an empty value becomes 0 instead of raising an error.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetResourceManager.GetString("LORBEVANTool_RotateShapes_ANGLEUNIT")
                pParam.Enabled = True
                pParam.Name = GetResourceManager.GetString("LORBEVANTool_RotateShapes_ANGLEUNIT")
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                MyParams.Add(pParam)

                '5-input:Angle Convention
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetResourceManager.GetString("LORBEVANTool_RotateShapes_ANGLECONVENTION")
                pParam.Enabled = True
                pParam.Name = GetResourceManager.GetString("LORBEVANTool_RotateShapes_ANGLECONVENTION")
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                MyParams.Add(pParam)


                Return MyParams
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        'this method will be called to allow parameter values to be validated.
        'if this function is not implemented, default validation will take place in the framework
        Dim intCnt As Integer 'Counter for parameter loop
        Dim pTempFeatureClass As IFeatureClass = Nothing
        Dim gpMessage As IGPMessage
        Dim gpMessages As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Dim pOutputFeatureClass As IFeatureClass = Nothing


        'Setup init parameter values:
        Try
            NativeMethods.Initialize()
            ' Builds the definitions only once; after that the cached array is compared with each
            ' new set of values.
            If pParameters Is Nothing Then pParameters = IGPFunction_ParameterInfo
            'Call the default 'InternalValidate to handle all default checks!'
            gpMessages = pGpUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

            'Now setup special validtion checks if needed...
            For intCnt = 0 To pParameters.Count - 1
                ' The definition supplies the display name used in error text, and the matching
                ' element of paramvalues supplies the value being checked.
                Dim pParam As IGPParameter = pParameters.Element(intCnt)
                Dim pGPParameter As IGPParameter = paramvalues.Element(intCnt)
                pFeatClassValue = pGpUtilities.UnpackGPValue(pGPParameter)
                gpMessage = gpMessages.GetMessage(intCnt)

                ' Empty values skip the custom checks and keep only the default validation
                ' messages.
                If Not pFeatClassValue.IsEmpty Then

                    Select Case intCnt

                        Case 0 'Input FeatureClass
                            If pGpUtilities.Exists(pFeatClassValue) Then
                                'Get the input and output path names
                                Dim strOut As String = pFeatClassValue.GetAsText
                                If strOut.Contains(App.ResourceLoader.GetString(53818)) Then strOut = App.PathNormalizer.Normalize(strOut)
                                pGpUtilities.DecodeFeatureLayer(pFeatClassValue, pTempFeatureClass, Nothing)
                            End If

                        Case 1 'Output Feature Class
                            Dim strOut As String = pFeatClassValue.GetAsText
                            If strOut.Contains(App.ResourceLoader.GetString(53818)) Then strOut = App.PathNormalizer.Normalize(strOut)
                            ' WorkspaceKind takes the two workspace labels from resources and
                            ' returns a label for the output path; an empty result leaves the
                            ' output parameter unchanged.
                            Dim strResult As String = App.FieldHelper.WorkspaceKind(strOut, GetResourceManager.GetString("LORBEVANTool_TR_SHP"), GetResourceManager.GetString("LORBEVANTool_TR_FGDB"))

                            If strResult <> String.Empty Then
                                ' The output schema comes from the input in parameter 0, so the
                                ' output can only be described once the input decodes as a table.
                                Dim pGPParam As IGPParameter = paramvalues.Element(0)
                                Dim pGPValue As IGPValue = pGpUtilities.UnpackGPValue(pGPParam)
                                Dim pInFeatureClass As IDETable = pGpUtilities.DecodeDETable(pGPValue)
                                ' With no decodable input, the loop stops here and the remaining
                                ' parameters get no custom checks.
                                If pInFeatureClass Is Nothing Then Exit For
                                'Output should have same shape type as input
                                Dim pOutFeatureClass As IDEFeatureClass = pInFeatureClass

                                ' The input fields are cloned so that preparing output fields
                                ' never edits the input's own field collection.
                                Dim pOutFieldsEdit As IFieldsEdit = pInFeatureClass.Fields
                                Dim pCloneFields As IClone = pOutFieldsEdit
                                Dim pOutFieldsEdit2 As IFieldsEdit = pCloneFields.Clone
                                Dim pFields As IFields = Nothing
                                ' The cloned fields are prepared differently for each workspace:
                                ' shapefile, file geodatabase, or another geodatabase, which
                                ' shares the file geodatabase path.
                                If strResult = GetResourceManager.GetString("LORBEVANTool_TR_SHP") Then
                                    'create new fields
                                    pFields = App.FieldHelper.PrepareFields(pOutFieldsEdit2, Nothing)

                                ElseIf strResult = GetResourceManager.GetString("LORBEVANTool_TR_FGDB") Or _
                                 strResult = (GetResourceManager.GetString("LORBEVANTool_TR_GDB")) Then
                                    Dim bValid As Boolean = True
                                    ' An error is reported only when CheckWorkspace returns True
                                    ' and also sets bValid to False; any other result goes on to
                                    ' field preparation.
                                    If App.FieldHelper.CheckWorkspace(strOut, bValid) Then
                                        If bValid = False Then
                                            gpMessages.ReplaceError(intCnt, 2, pParam.DisplayName & GetResourceManager.GetString("LORBEVANTool_TR_FIELDNAME_NOTALLOW_FGDB"))
                                            Exit For
                                        End If
                                    End If
                                    'create new fields
                                    pFields = App.FieldHelper.PrepareGdbFields(pOutFieldsEdit2)
                                Else
                                    ' For an unrecognised workspace label, an error replaces
                                    ' parameter 1's message, pFields stays Nothing, and the
                                    ' unprepared clone of the input fields is still written into
                                    ' the output description.
                                    gpMessages.ReplaceError(intCnt, 2, pParam.DisplayName & GetResourceManager.GetString("LORBEVANTool_InvalidTableName"))
                                End If

                                If Not pFields Is Nothing Then
                                    pOutFieldsEdit2 = pFields
                                End If
                                ' FindField returns -1 when the name is absent, so the integer
                                ' field from the ORIG_FID resource is added at most once, even if
                                ' preparation already supplied it.
                                Dim i As Long = pOutFieldsEdit2.FindField(GetResourceManager.GetString("LORBEVANTool_ORIG_FID"))
                                If i = -1 Then
                                    Dim pOrgFieldEdit As IFieldEdit = New Field
                                    pOrgFieldEdit.Name = GetResourceManager.GetString("LORBEVANTool_ORIG_FID")
                                    pOrgFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                    pOutFieldsEdit2.AddField(pOrgFieldEdit)
                                End If

                                ' The current output value is cloned, given the input's shape type
                                ' and the prepared fields, and packed back into the parameter, so
                                ' the edit reaches the framework through paramvalues.
                                Dim pCloneValue As IClone = pFeatClassValue
                                Dim pNewValue As IGPValue = pCloneValue.Clone
                                Dim pNewIDE As IDEFeatureClass = pNewValue
                                pNewIDE.ShapeType = pOutFeatureClass.ShapeType
                                Dim pNewIDETbl As IDETable = pNewIDE
                                pNewIDETbl.Fields = pOutFieldsEdit2

                                pNewValue = pNewIDETbl
                                pGpUtilities.PackGPValue(pNewValue, pGPParameter)
                            End If

                        Case 2 'Angle/Azimuth Field Name
                        Case 3  'Move Feature to Origin Layer
                        Case 4 'Angle Unit
                        Case 5 'Angle Convention

                    End Select
                End If
            Next

            'set the output parameter value
            IGPFunction_Validate = gpMessages
            Exit Function
        Catch
            ' Any exception inside validation turns into a single error message holding
            ' Err.Description, instead of letting it leave the tool.
            gpMessages.AddError(2, GetResourceManager.GetString("LORBEVANTool_ExceptionError") & Err.Description & " )")
            IGPFunction_Validate = gpMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        'this method is called to run the function.  "paramvalues" are the values for the parameters defined in parameterinfo 
        'use the trackcancel object to monitor cancellation requests by the user.
        'if your function cannot be cancelled you can ignore the trackcancel parameter.
        'Use the "message" object to send error, warning, or informative messages back to the caller (e.g. to the Output Messages Window in ArcToolBox)
        Dim pInputFeatClass As IFeatureClass = Nothing
        Dim bProgressShown As Boolean = False

        Try
            ' A local pParameters holds the run-time values; the field keeps the definitions
            ' built by ParameterInfo.
            Dim pParameters As IArray = paramvalues

            ' Initialize variables

            'Input FeatureClass
            Dim pParam As IGPParameter = pParameters.Element(0)
            ' A value from a model can arrive as a GPVariable, so it is unpacked before decoding;
            ' every parameter read below repeats this step.
            pFeatClassValue = pParam.Value

            If TypeOf pFeatClassValue Is IGPVariable Then
                pFeatClassValue = pGpUtilities.UnpackGPValue(pFeatClassValue)
            End If

            pGpUtilities.DecodeFeatureLayer(pFeatClassValue, pInputFeatClass, Nothing)

            'Output Field Name
            pParam = pParameters.Element(1)
            pFeatClassValue = pParam.Value
            If TypeOf pFeatClassValue Is IGPVariable Then pFeatClassValue = pGpUtilities.UnpackGPValue(pFeatClassValue)

            ' The output parameter's text is used both as the output location passed to
            ' TransformShapes and as the prefix of messages about the output.
            Dim strOutputFieldName As String = pFeatClassValue.GetAsText

            ' The environment manager is cast to IGeoProcessorSettings to read the OverwriteOutput
            ' setting.
            Dim pGeoProcSettings As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when overwrite is enabled, once the checks below
            ' have passed. Otherwise the run stops with an error before any work is done.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here; when overwrite is off, the run ends
            ' before any input beyond parameter 1 is read.
            If pGpUtilities.Exists(pFeatClassValue) Then
                If pGeoProcSettings.OverwriteOutput Then
                    pOutVal = pFeatClassValue
                Else
                    message.AddError(2, strOutputFieldName & GetResourceManager.GetString("ETGPMSG_OverwriteExistFile_False"))
                    Exit Sub
                End If
            End If

            'Angle/Azimuth Field Name
            pParam = pParameters.Element(2)
            pFeatClassValue = pParam.Value
            If TypeOf pFeatClassValue Is IGPVariable Then pFeatClassValue = pGpUtilities.UnpackGPValue(pFeatClassValue)

            ' The text of parameter 2 is converted implicitly to Double, so text that does not
            ' convert raises an exception, which the Catch block reports as an error.
            Dim pAngleField As Double = pFeatClassValue.GetAsText

            'Test Shape input 
            Dim pMoveFeature As IFeatureClass = Nothing
            pParam = pParameters.Element(3)
            pFeatClassValue = pParam.Value
            If TypeOf pFeatClassValue Is IGPVariable Then
                pFeatClassValue = pGpUtilities.UnpackGPValue(pFeatClassValue)
            End If
            ' pMoveFeature stays Nothing when the optional point layer is empty, and that choice
            ' decides the mode selected further down.
            If Not pFeatClassValue.IsEmpty Then
                pGpUtilities.DecodeFeatureLayer(pFeatClassValue, pMoveFeature, Nothing)
            End If

            'Angle Unit
            pParam = pParameters.Element(4)
            pFeatClassValue = pParam.Value
            If TypeOf pFeatClassValue Is IGPVariable Then
                pFeatClassValue = pGpUtilities.UnpackGPValue(pFeatClassValue)
            End If

            ' Example: an empty unit parameter gives IsNumeric("") = False, so bStatusAngle stays
            ' False and pAngleConvert keeps the Double default of 0.
            Dim bStatusAngle As Boolean = False
            If IsNumeric(pFeatClassValue.GetAsText) Then
                bStatusAngle = True
            End If

            Dim pAngleConvert As Double
            If bStatusAngle Then
                pAngleConvert = CDbl(pFeatClassValue.GetAsText)
            End If

            'Azimuth Convention
            pParam = pParameters.Element(5)
            pFeatClassValue = pParam.Value
            If TypeOf pFeatClassValue Is IGPVariable Then
                pFeatClassValue = pGpUtilities.UnpackGPValue(pFeatClassValue)
            End If

            'Test if Azimuth Convention input
            Dim bStatusAz As Boolean = False
            ' The convention parameter follows the same rule: non-numeric or empty text leaves
            ' pAzimuthConvert at 0 and bStatusAz False.
            If IsNumeric(pFeatClassValue.GetAsText) Then
                bStatusAz = True
            End If

            Dim pAzimuthConvert As Double
            If bStatusAz Then
                pAzimuthConvert = CDbl(pFeatClassValue.GetAsText)
            End If

            'Rotate all features based on Angle Field
            'Get user Move Feature 
            Dim strMoveFeature As String = ""
            ' Example: with no point layer, a unit of "1" and a convention of "2" select the
            ' USERONLYX value, while an empty convention stops the run with an input error. With a
            ' point layer, XCENTER is chosen, and non-numeric unit or convention values are passed
            ' as 0.
            If pMoveFeature Is Nothing Then
                If bStatusAngle And bStatusAz Then
                    strMoveFeature = GetResourceManager.GetString("LORBEVANValue_USERONLYX")
                Else
                    message.AddError(2, strOutputFieldName & GetResourceManager.GetString("LORBEVANTool_Error_Input"))
                    Exit Sub
                End If

            Else
                strMoveFeature = GetResourceManager.GetString("LORBEVANValue_XCENTER")
            End If
            ' The transformation method name comes from resources and is passed unchanged to
            ' TransformShapes.
            Dim strTransMethod As String = GetResourceManager.GetString("LORBEVANValue_AFFINE")

            ' The run stops with a message box unless 2 * Offsets(5) + Offsets(2) + Offsets(9)
            ' equals 10. Because this happens before the delete below, an existing output survives
            ' the failure.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                MessageBox.Show(GetResourceManager.GetString("LORBEVANTool_Error_extensions"))
                Exit Sub
            End If

            ' The licence check repeats IsLicensed at run time and also comes before any deletion.
            If App.KeyTable.CheckLicence() = False Then
                MessageBox.Show(GetResourceManager.GetString("LORBEVANTool_Error_LocationLicence"))
                Exit Sub
            End If

            ' The existing output is deleted only after every check has passed, and a warning is
            ' logged before the delete.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutputFieldName & GetResourceManager.GetString("ETGPMSG_OverwriteExistFile"))
                pGpUtilities.Delete(pOutVal)
            End If

            'Call geoprocessing tool to rotation
            Dim strGPTool As String = GetResourceManager.GetString("ETGPMSG_RotateShape")
            ' The display name is read once so the progress dialog and any error message name the
            ' tool the same way.
            Dim pOutputDisplayName As String = IGPFunction_DisplayName
            App.DialogHelper.ShowProgress(GetResourceManager.GetString("LORBEVANTool_CheckDialog"), pOutputDisplayName, True)
            ' The flag is set right after the dialog opens so the Catch block closes the dialog
            ' only when it was actually shown.
            bProgressShown = True
            ' Every gathered value goes to TransformShapes in one call; a Nothing result is
            ' treated as failure.
            Dim pOutputFeatureClass As IFeatureClass = App.BufferBuilder.TransformShapes(pInputFeatClass, strOutputFieldName, strMoveFeature, pAngleConvert, pAzimuthConvert, pAngleField, 0, strTransMethod, pMoveFeature)
            If pOutputFeatureClass Is Nothing Then
                ' On failure an error is logged, the dialog status is updated, and the dialog is
                ' hidden by the second call with False, so it does not stay open.
                message.AddError(2, GetResourceManager.GetString("LORBEVANTool_ExecuteError") & pOutputDisplayName & strGPTool)
                App.DialogHelper.ShowProgress(GetResourceManager.GetString("LORBEVANTool_UncheckStatus"), pOutputDisplayName, True)
                App.DialogHelper.ShowProgress(GetResourceManager.GetString("LORBEVANTool_UncheckStatus"), "", False)
                Exit Sub
            End If

            ' The success path uses the same two-step close as the failure path: update the
            ' status, then hide the dialog.
            strGPTool = GetResourceManager.GetString("LORBEVANTool_SucceedStatus")
            App.DialogHelper.ShowProgress(strGPTool, pOutputDisplayName, True)
            App.DialogHelper.ShowProgress(GetResourceManager.GetString("LORBEVANTool_UncheckStatus"), "", False)
            Exit Sub

        Catch
            ' Exceptions from any step, including value conversion and TransformShapes, are turned
            ' into one error message with Err.Description.
            message.AddError(2, GetResourceManager.GetString("LORBEVANTool_ExceptionError") & Err.Description)
            If bProgressShown Then App.DialogHelper.ShowProgress(GetResourceManager.GetString("LORBEVANTool_UncheckStatus"), "", False)
        End Try

    End Sub

#End Region

End Class
End Namespace
