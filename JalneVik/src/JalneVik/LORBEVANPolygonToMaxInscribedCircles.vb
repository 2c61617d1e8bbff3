' Runs a geoprocessing tool that turns each polygon of an input layer into point output through
' LineRasterizer.CreateInscribedCirclesPoints. ParameterInfo fixes the layout both other entry
' points rely on: index 0 is the polygon input and index 1 is the output feature class. Validate
' builds the output schema ahead of the run. It copies the input fields, adapts them through
' FieldHelper for the target workspace kind, adds three double fields and marks the shape as
' point. Execute decodes both values, handles an existing output, runs the gating checks and then
' creates the output while reporting status through DialogHelper. The field
' m_strShowCriticalFacilities is shared scratch that both methods overwrite for each parameter
' they read.
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Editor
Imports System.Math
Imports ESRI.ArcGIS.Carto
Imports System.Data.OleDb
Imports App


Namespace JalneVik
Public Class LORBEVANPolygonToMaxInscribedCircles
    Implements IGPFunction, IGPToolBackground
#Region "Members"
    ''' <summary>
    ''' Holds whichever parameter value was unpacked most recently. Validate and Execute each
    ''' reassign it per parameter, so its content is meaningful only within the step that just set
    ''' it.
    ''' </summary>
    Private m_strShowCriticalFacilities As IGPValue
    ''' <summary>
    ''' Parameter definitions, built lazily by the first Validate call and reused on later calls.
    ''' </summary>
    Private m_parameterInfo As IArray
    Private m_GPUtilities As GPUtilities = New GPUtilities
#End Region
#Region "Properties"
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards assignments. The getter's result comes only from
            ' NativeMethods.IsBackgroundEnabled.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region
#Region "IGPFunction Implementations"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Polygon To Maximum Inscribed Circles"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(143), IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1510
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory, with no
            ' separator inserted between them.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "GPPolygonToMaxInscribedCircles.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "PolygonToMaximumInscribedCircles"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        'No renderer needed for this function
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' The order of Add calls defines the parameter indices. Validate and Execute read
                ' paramvalues.Element(0) as the input and Element(1) as the output, so reordering
                ' here breaks both.
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                Dim inFeatureClassParam As IGPParameterEdit = New GPParameter
                Dim inFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Restricting the domain to polygons means the dialog accepts only polygon layers
                ' for the input.
                inFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                inFeatureClassParam.DataType = New GPFeatureLayerType
                inFeatureClassParam.Domain = inFeatureClassDomain
                inFeatureClassParam.Value = New GPFeatureLayer
                inFeatureClassParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inFeatureClassParam.DisplayName = "Input Polygon Feature Class"
                inFeatureClassParam.Name = "Input Polygon Feature Class"
                inFeatureClassParam.Enabled = True
                inFeatureClassParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(inFeatureClassParam)

                ' The same variable is reused for the output definition. Its value starts as an
                ' empty DEFeatureClass, whose schema Validate fills in once an output path is
                ' given.
                inFeatureClassParam = New GPParameter
                inFeatureClassParam.DataType = New DEFeatureClassType
                inFeatureClassParam.Value = New DEFeatureClass
                inFeatureClassParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                inFeatureClassParam.DisplayName = "Output Point Feature Class"
                inFeatureClassParam.Name = "Output Point Feature Class"
                inFeatureClassParam.Enabled = True
                inFeatureClassParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(inFeatureClassParam)

                Return parameters
            Catch ex As Exception
                ' On any exception no parameter list is returned at all.
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim inDesFeatureClass As IFeatureClass = Nothing
        Dim pGPMessages As IGPMessages = New GPMessages
        Try
            ' This call sits inside the Try, so a failure here surfaces as the generic error added
            ' in the Catch.
            Call NativeMethods.CheckInspectorLicense()


            If m_parameterInfo Is Nothing Then m_parameterInfo = IGPFunction_ParameterInfo

            ' Validate reads messages back by parameter index, so errors placed with ReplaceError
            ' land on the message of the output parameter.
            pGPMessages = m_GPUtilities.InternalValidate(m_parameterInfo, paramvalues, updateValues, True, envMgr)

            ' Walks definitions and supplied values in parallel. This assumes paramvalues lists
            ' the same two parameters in the same order.
            For intParamIndex As Integer = 0 To m_parameterInfo.Count - 1

                Dim gpParam As IGPParameter = CType(m_parameterInfo.Element(intParamIndex), IGPParameter)
                Dim pGPParamValue As IGPParameter = CType(paramvalues.Element(intParamIndex), IGPParameter)

                ' Unpack the value into the IGPValue
                m_strShowCriticalFacilities = m_GPUtilities.UnpackGPValue(pGPParamValue)

                Dim pGPMessage As IGPMessage = pGPMessages.GetMessage(intParamIndex)
                ' Empty values are skipped, so the output schema is built only after both an
                ' output path exists and this branch is reached.
                If Not m_strShowCriticalFacilities.IsEmpty() Then

                    ' check if possible to open the Input Feature Class
                    If intParamIndex = 0 Then
                        If m_GPUtilities.Exists(m_strShowCriticalFacilities) Then
                            Dim strFilePath As String = m_strShowCriticalFacilities.GetAsText()
                            If strFilePath.Contains(".sde\") Then
                                strFilePath = PathNormalizer.NormalizePath(strFilePath)
                            End If
                        End If

                        ' Output
                    ElseIf intParamIndex = 1 Then
                        Dim strFilePath As String = m_strShowCriticalFacilities.GetAsText
                        If strFilePath.Contains(".sde\") Then strFilePath = PathNormalizer.NormalizePath(strFilePath)
                        ' The workspace kind is decided from the path text alone. The Select Case
                        ' below compares this part against resource strings.
                        Dim strBrowse As String = FieldHelper.GetPathPart(strFilePath)

                        ' With no recognisable path part, nothing is packed and the output value
                        ' keeps its previous schema.
                        If Not strBrowse = String.Empty Then

                            ' Check the input features
                            ' Retrieve the data from the first parameter
                            Dim pFeatureClassDomainValue As IGPParameter = paramvalues.Element(0)
                            Dim inFeatureClassParamValue As IGPValue = m_GPUtilities.UnpackGPValue(pFeatureClassDomainValue)
                            Dim pFeatureClass As IDETable = m_GPUtilities.DecodeDETable(inFeatureClassParamValue)
                            ' Check for a null object
                            If pFeatureClass Is Nothing Then Exit For

                            ' Cast to a DEFeatureClass
                            Dim pDEFeatureClass As IDEFeatureClass = CType(pFeatureClass, IDEFeatureClass)

                            ' Set up the Fields collection for the output table
                            ' Cast to IClone for copying
                            Dim pFieldsEdit As IFieldsEdit = CType(pFeatureClass.Fields, IFieldsEdit)

                            ' Cloning the input fields keeps the additions below off the input
                            ' table's own field collection.
                            Dim pClone As IClone = CType(pFieldsEdit, IClone)
                            Dim pOutputFieldsEdit As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)

                            ' Set all the fields
                            Dim pFields As IFields = Nothing
                            ' One resource string selects shapefile field handling and two others
                            ' select geodatabase handling. Any other path part puts an error on
                            ' the output parameter and stops validation.
                            Select Case strBrowse

                                Case ResourceLoader.GetString(62093)
                                    pFields = FieldHelper.GetShapeFileFields(pOutputFieldsEdit, Nothing)

                                Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                    Dim blnIsLocal As Boolean = True
                                    ' GetFCGeoDatabase reports locality through the ByRef flag. If
                                    ' it returns False, blnIsLocal stays True and the geodatabase
                                    ' fields are still built.
                                    If FieldHelper.GetFCGeoDatabase(strFilePath, blnIsLocal) Then
                                        If Not blnIsLocal Then
                                            pGPMessages.ReplaceError(intParamIndex, 2, gpParam.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    pFields = FieldHelper.GetGeoDatabaseFields(pOutputFieldsEdit)
                                Case Else
                                    pGPMessages.ReplaceError(intParamIndex, 2, gpParam.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                            End Select

                            ' When the helper returns Nothing, the plain clone of the input fields
                            ' is kept as the output schema.
                            If Not (pFields Is Nothing) Then
                                pOutputFieldsEdit = pFields
                            End If

                            ' Check for existing fields
                            Dim intFindField As Long = pOutputFieldsEdit.FindField(ResourceLoader.GetString(8131))
                            If intFindField = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name = ResourceLoader.GetString(8131)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pOutputFieldsEdit.AddField(pField)
                            End If

                            intFindField = pOutputFieldsEdit.FindField(ResourceLoader.GetString(8140))
                            If intFindField = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name = ResourceLoader.GetString(8140)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pOutputFieldsEdit.AddField(pField)
                            End If

                            intFindField = pOutputFieldsEdit.FindField(ResourceLoader.GetString(87631))
                            If intFindField = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name = ResourceLoader.GetString(87631)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pOutputFieldsEdit.AddField(pField)
                            End If

                            ' Cast to a DETable
                            Dim pGPValue As IGPValue
                            ' The edits work on a clone of the output value rather than on it
                            ' directly. The clone's shape type is set to point and its fields are
                            ' replaced before it is packed back into the output parameter.
                            Dim pClone1 As IClone = m_strShowCriticalFacilities
                            pGPValue = CType(pClone1.Clone, IGPValue)
                            pDEFeatureClass = CType(pGPValue, IDEFeatureClass)
                            pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                            pFeatureClass = CType(pDEFeatureClass, IDETable)
                            ' Set the Fields on the output value
                            pFeatureClass.Fields = pOutputFieldsEdit
                            pGPValue = CType(pFeatureClass, IGPValue)
                            ' Pack the output featureClass into the output parameter
                            m_GPUtilities.PackGPValue(pGPValue, pGPParamValue)
                        End If
                    End If
                End If
            Next intParamIndex

            Return pGPMessages
        Catch ex As Exception
            ' Handle the error in the standard way
            pGPMessages.AddError(2, "Error in Validate method. " & Err.Description & ".")
            Return pGPMessages

        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        ' Filled by reference through DecodeFeatureLayer.
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pOutFeatureClass As IFeatureClass
        Dim strOutFeatureClass As String
        ' Records whether the status display was opened, so the Catch closes it only in that case.
        Dim bStatusShown As Boolean = False

        Try
            ' A local m_parameterInfo holds this run's values, so the field keeps the parameter
            ' list that Validate builds.
            Dim m_parameterInfo As IArray = paramvalues

            Dim inFeatureClassParam As IGPParameter = CType(m_parameterInfo.Element(0), IGPParameter)
            m_strShowCriticalFacilities = inFeatureClassParam.Value
            ' A value can arrive wrapped as a variable, and unpacking yields the underlying data
            ' value before it is decoded.
            If TypeOf m_strShowCriticalFacilities Is IGPVariable Then

                ' Unpack the value
                m_strShowCriticalFacilities = m_GPUtilities.UnpackGPValue(m_strShowCriticalFacilities)
            End If
            m_GPUtilities.DecodeFeatureLayer(m_strShowCriticalFacilities, pFeatureClass, Nothing)

            ' The same scratch field now takes the output value, replacing the input value decoded
            ' just above.
            inFeatureClassParam = CType(m_parameterInfo.Element(1), IGPParameter)
            m_strShowCriticalFacilities = inFeatureClassParam.Value
            If TypeOf m_strShowCriticalFacilities Is IGPVariable Then

                ' Unpack the value
                m_strShowCriticalFacilities = m_GPUtilities.UnpackGPValue(m_strShowCriticalFacilities)
            End If
            strOutFeatureClass = m_strShowCriticalFacilities.GetAsText
            Dim gp As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here when overwriting is allowed. Otherwise an
            ' error is added and the run ends before any work is done.
            If m_GPUtilities.Exists(m_strShowCriticalFacilities) Then
                ' Check for the overwriteoutput setting, and delete the output if we can.
                If gp.OverwriteOutput = True Then
                    pOutVal = m_strShowCriticalFacilities
                Else
                    message.AddError(2, strOutFeatureClass & " exists.")
                    Exit Sub
                End If
            End If
            ' Unless this sum of LookupTables.Offsets entries equals 10, the run stops after the
            ' out-of-service window. No message is added, so the tool reports no geoprocessing
            ' error. Both this check and the extension check run before an existing output is
            ' deleted.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                NativeMethods.DisplayOutOfServiceWindows(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' Like the check above, this stop adds no geoprocessing message.
            If Not KeyTable.CheckExtension(KeyTable.GetExtensions()) Then
                NativeMethods.DisplayOutOfServiceWindows(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' Deletion waits until both checks pass, so a run that stops at either check leaves an
            ' existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutFeatureClass & " exists, deleting.")
                m_GPUtilities.Delete(pOutVal)
            End If

            ' The suffix is read up front so the failure message below can be built without
            ' another lookup.
            Dim strErrorSuffix As String = ResourceLoader.GetString(155425)
            Dim strFunctionName As String = IGPFunction_DisplayName
            DialogHelper.SetUserReturnString(ResourceLoader.GetString(155480), strFunctionName, True)
            ' From this point on, every exit path, including the Catch, issues the closing
            ' SetUserReturnString call with an empty string and False.
            bStatusShown = True

            ' parameters are validated, now call function
            pOutFeatureClass = LineRasterizer.CreateInscribedCirclesPoints(pFeatureClass, strOutFeatureClass, strFunctionName, ResourceLoader.GetString(54481))
            If pOutFeatureClass Is Nothing Then
                ' The error text is built as a resource prefix, then the display name, then the
                ' suffix read earlier.
                message.AddError(2, ResourceLoader.GetString(153836) & strFunctionName & strErrorSuffix)
                DialogHelper.SetUserReturnString(ResourceLoader.GetString(54021), strFunctionName, True)
                DialogHelper.SetUserReturnString(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' The success path reports completion with the function name and then makes the same
            ' closing call as the failure path.
            DialogHelper.SetUserReturnString(ResourceLoader.GetString(54127), strFunctionName, True)
            DialogHelper.SetUserReturnString(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            ' Handle the error in the standard way
            message.AddError(2, ResourceLoader.GetString(173142) & Err.Description)
            ' If the failure happened before the status display was opened, no closing call is
            ' made.
            If bStatusShown Then DialogHelper.SetUserReturnString(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
#End Region
End Class
End Namespace
