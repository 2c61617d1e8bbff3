' Defines a geoprocessing tool that builds a polygon feature class of TIN triangles from an input
' feature layer. ParameterInfo lays out five parameters in a fixed order: input layer, output
' feature class, a field choice, and two optional doubles. Validate and Execute both read these
' parameters by position. Validate runs the framework checks, then derives the output schema from
' the input's fields according to the chosen TIN kind and packs it into the output parameter.
' Execute unpacks each value, handles overwriting, fills defaults, runs the product checks and
' calls MakeTinPolygons inside a pair of dialog-helper calls that open and close a progress
' display.
Imports System
Imports System.Array
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Namespace JalneVik
''' <summary>
''' Plugs into the geoprocessing framework through IGPFunction and IGPToolBackground, so every
''' member is called by the framework, not by other code here.
''' </summary>
Public Class LORBEVANBuildPolygonZTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch slot that is reassigned for each parameter read in Validate and Execute. It holds
    ''' only the last value unpacked and carries nothing meaningful between calls.
    ''' </summary>
    Private piInputCoverage As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on first Validate, so later validations on this instance
    ''' compare values against one array instead of a fresh ParameterInfo each time.
    ''' </summary>
    Private paramvarArray As IArray
    ''' <summary>
    ''' One utilities object per tool instance, used to unpack, pack, test, decode and delete
    ''' geoprocessing values.
    ''' </summary>
    Private pGPUtilities As GPUtilities = New GPUtilitiesClass

#Region "IGPFunction Implementation"

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessagesClass()
        Dim i As Integer
        Dim pEditOutParameter As IGPParameter
        Dim pEditInParameter As IGPParameter
        Dim pGPMessage As IGPMessage
        Dim sTemp As String = String.Empty
        Try
            App.NativeMethods.TrackUsage()
            ' ParameterInfo builds a new array on every call, so it is built only once here. If it
            ' returned Nothing, the Count below throws and the Catch block reports the error.
            If (Me.paramvarArray Is Nothing) Then Me.paramvarArray = Me.ParameterInfo
            ' InternalValidate produces one message per parameter. The loop reads them back with
            ' GetMessage(i), so message index i always belongs to parameter i.
            pMessages = pGPUtilities.InternalValidate(Me.paramvarArray, paramvalues, updateValues, True, envMgr)
            ' Get Error Messages
            For i = 0 To Me.paramvarArray.Count - 1
                ' Definitions and values are paired by index, which depends on paramvalues having
                ' the order set in ParameterInfo.
                pEditOutParameter = Me.paramvarArray.Element(i)
                pEditInParameter = paramvalues.Element(i)
                Me.piInputCoverage = pGPUtilities.UnpackGPValue(pEditInParameter)
                pGPMessage = pMessages.GetMessage(i)
                ' Empty parameters are skipped, so an output that has not been filled in triggers
                ' no schema work.
                If (Not piInputCoverage.IsEmpty) Then
                    'Check Input Path
                    If (i = 0) Then
                        If (pGPUtilities.Exists(piInputCoverage)) Then
                            sTemp = piInputCoverage.GetAsText()
                            If sTemp.Contains("\") Then sTemp = App.PathNormalizer.TrimBackSlash(sTemp)
                        End If
                    ElseIf (i = 1) Then
                        ' Index 1 is the output. Its path goes through the path normalizer only
                        ' when it contains a backslash, and FindName then gives the TIN kind that
                        ' selects the schema below.
                        Dim sOut As String = piInputCoverage.GetAsText()
                        If (sOut.Contains("\")) Then sOut = App.PathNormalizer.TrimBackSlash(sOut)
                        Dim sName As String = App.FieldHelper.FindName(sOut)
                        ' An empty kind name leaves the output untouched. Any non-empty name other
                        ' than the three handled below is rejected with the illegal-default error.
                        If (sName <> String.Empty) Then
                            Dim pOrgParameter As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim pOrgValue As IGPValue = pGPUtilities.UnpackGPValue(pOrgParameter)
                            Dim pDEFeatureClass As IDEFeatureClass
                            Dim pDETable As IDETable
                            ' The schema comes from input parameter 0. If it cannot be decoded as
                            ' a table, the loop ends and the remaining messages stay as
                            ' InternalValidate left them.
                            pDETable = pGPUtilities.DecodeDETable(pOrgValue)
                            If pDETable Is Nothing Then
                                Exit For
                            End If
                            pDEFeatureClass = pDETable
                            Dim pOutFields As IFieldsEdit
                            pOutFields = pDETable.Fields
                            ' The input's field set is cloned so the schema edits below change
                            ' only the copy, never the input's own fields.
                            Dim pclone As IClone
                            pclone = pOutFields
                            Dim pNewFields As IFieldsEdit
                            pNewFields = pclone.Clone
                            Dim pSchemaCopy As IFields = Nothing
                            If sName = "TIN" Then
                                pSchemaCopy = App.FieldHelper.fcTinSchemaCopy(pNewFields, Nothing)
                            ElseIf sName = "TIN (Weighted)" Or sName = "TIN (Line Weighted)" Then
                                Dim bHasWeight As Boolean = True
                                ' bHasWeight starts True. The missing-field error is raised only
                                ' when FieldExist returns True and leaves bHasWeight False; a
                                ' False return skips the check and goes on to the weighted schema.
                                If App.FieldHelper.FieldExist(sOut, bHasWeight) = True Then
                                    If bHasWeight = False Then
                                        pMessages.ReplaceError(i, 2, pEditOutParameter.DisplayName & My.Resources.ALPointField1118)
                                        Exit For
                                    End If
                                End If
                                pSchemaCopy = App.FieldHelper.fcWTinSchemaCopy(pNewFields)
                            Else : pMessages.ReplaceError(i, 2, pEditOutParameter.DisplayName & My.Resources.ALIllegalDefault)
                                Exit For
                            End If

                            ' When the helper returns Nothing, the unmodified clone of the input
                            ' fields is used as the output schema.
                            If Not pSchemaCopy Is Nothing Then pNewFields = pSchemaCopy
                            ' The output value is cloned, typed as polygon and given the derived
                            ' fields. It is then packed back into the output parameter so the tool
                            ' dialog and model see the schema before the tool runs.
                            pclone = piInputCoverage
                            Dim pOutValue As IGPValue
                            pOutValue = pclone.Clone
                            pDEFeatureClass = pOutValue
                            pDEFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                            pDETable = pDEFeatureClass
                            pDETable.Fields = pNewFields
                            pOutValue = pDETable
                            pGPUtilities.PackGPValue(pOutValue, pEditInParameter)
                        End If
                    ElseIf i = 2 Then
                    ElseIf i = 3 Then
                    ElseIf i = 4 Then
                    End If
                End If
            Next
            Validate = pMessages
        Catch exception1 As System.Exception
            ' Any exception becomes a single added error, and the messages gathered so far are
            ' still returned.
            pMessages.AddError(2, "Error in Validating Function (" + Err.Description + ")")
            Validate = pMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads parameters 0 to 4 by position, in the order ParameterInfo defines. An early Exit Sub
    ''' leaves any existing output untouched, because deletion happens only after all checks pass.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pfcBase As IFeatureClass = Nothing
        Dim pOutSurface As IFeatureClass
        Dim pEditInParameter As IGPParameter
        Dim pWS As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try
            ' A local array holds the run's values; the cached parameter array keeps the
            ' definitions from ParameterInfo for a later Validate on this instance.
            Dim paramvarArray As IArray = paramvalues
            pEditInParameter = paramvarArray.Element(0)
            ' In a model a parameter value may be a variable. It is unpacked to the real value,
            ' and the same step repeats for every parameter below.
            piInputCoverage = pEditInParameter.Value
            If TypeOf piInputCoverage Is IGPVariable Then
                piInputCoverage = pGPUtilities.UnpackGPValue(piInputCoverage)
            End If

            Dim pQFilter As IQueryFilter
            ' Gives the input feature class in pfcBase, which is later passed to
            ' FeaturesWithAttributes and MakeTinPolygons.
            pGPUtilities.DecodeFeatureLayer(piInputCoverage, pfcBase, pQFilter)
            pEditInParameter = paramvarArray.Element(1)
            piInputCoverage = pEditInParameter.Value
            If TypeOf piInputCoverage Is IGPVariable Then
                piInputCoverage = pGPUtilities.UnpackGPValue(piInputCoverage)
            End If
            Dim sOutTin As String = piInputCoverage.GetAsText
            Dim pEnv As IGeoProcessorSettings = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' For an existing output, overwrite mode keeps it in pOutVal for deletion later.
            ' Without overwrite, an error is added and nothing is created.
            If (pGPUtilities.Exists(piInputCoverage)) Then
                If (pEnv.OverwriteOutput) Then
                    pOutVal = piInputCoverage
                Else
                    message.AddError(2, sOutTin & My.Resources.ALExistAndNoOver1115)
                    Exit Sub
                End If
            End If
            Dim sType As String
            pEditInParameter = paramvarArray.Element(2)
            piInputCoverage = pEditInParameter.Value
            If TypeOf piInputCoverage Is IGPVariable Then
                piInputCoverage = pGPUtilities.UnpackGPValue(piInputCoverage)
            End If
            ' The type text is passed on unchanged except for the line-weighted case. For example,
            ' "TIN (Line Weighted)" on lines that have attributes becomes "True", while "TIN"
            ' reaches MakeTinPolygons as "TIN".
            sType = piInputCoverage.GetAsText
            If (sType = "TIN (Line Weighted)") Then
                If (App.NativeMethods.FeaturesWithAttributes(pfcBase)) Then
                    sType = "True"
                Else
                    message.AddError(2, My.Resources.GPLinesWithoutAttributes)
                End If
            End If

            pEditInParameter = paramvarArray.Element(3)
            piInputCoverage = pEditInParameter.Value
            If TypeOf piInputCoverage Is IGPVariable Then
                piInputCoverage = pGPUtilities.UnpackGPValue(piInputCoverage)
            End If
            Dim dOrientation As Double
            ' An empty parameter 3 falls back to 315. ParameterInfo limits this value to 0 through
            ' 360 inclusive.
            If Not piInputCoverage.IsEmpty() Then
                If (IsNumeric(CDbl(piInputCoverage.GetAsText))) Then
                    dOrientation = piInputCoverage.GetAsText()
                Else : dOrientation = 315
                End If
            Else
                dOrientation = 315
            End If


            pEditInParameter = paramvarArray.Element(4)
            piInputCoverage = pEditInParameter.Value
            If TypeOf piInputCoverage Is IGPVariable Then
                piInputCoverage = pGPUtilities.UnpackGPValue(piInputCoverage)
            End If
            Dim dInputAngle As Double
            ' An empty parameter 4 falls back to 45. ParameterInfo limits this value to 0 through
            ' 90 inclusive.
            If Not piInputCoverage.IsEmpty() Then
                If (IsNumeric(CDbl(piInputCoverage.GetAsText))) Then
                    dInputAngle = piInputCoverage.GetAsText
                Else
                    dInputAngle = 45
                End If
            Else
                dInputAngle = 45
            End If

            ' The run goes on only when this combination of lookup entries equals 10 and the
            ' product-code check passes. Otherwise ShowMessage is called and the sub returns
            ' without adding a geoprocessing message.
            If (2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9)) <> 10 Then
                Dim bSuccess As Boolean = App.NativeMethods.ShowMessage("1")
                Exit Sub
            Else
                If Not App.KeyTable.CheckProduct(App.KeyTable.ProductCode()) Then
                    Dim bSuccess As Boolean = App.NativeMethods.ShowMessage("1")
                    Exit Sub
                End If
            End If

            ' The old output is deleted only now, after the product checks, and a warning records
            ' the overwrite.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutTin & My.Resources.ALOKToOverWrite1116)
                pGPUtilities.Delete(pOutVal)
            End If

            ' sInputZ starts empty and goes into MakeTinPolygons. sReturnString starts as the
            ' tool's display name, and both are appended to the error text on failure.
            Dim sInputZ, sReturnString As String
            sInputZ = String.Empty
            sReturnString = My.Resources.GPBuildPolygonZTINFunctionDis
            ' Opens the progress display. bProgressOpen is set right after so the Catch block
            ' knows whether it must close it.
            Dim zSuccess As Boolean = App.DialogHelper.SetEventHandler(My.Resources.EnumPropertyZFactor, sReturnString, True)
            bProgressOpen = True
            pOutSurface = App.AppPaths.MakeTinPolygons(pfcBase, sOutTin, sType, dOrientation, dInputAngle, sInputZ)
            ' A Nothing result means no output was built. The error is logged, the display is
            ' switched and then closed with the empty False call, and control jumps past the
            ' success branch.
            If pOutSurface Is Nothing Then
                message.AddError(2, My.Resources.GPErrorInTinOutput & sReturnString & sInputZ)
                Dim bSuccess As Boolean = App.DialogHelper.SetEventHandler(My.Resources.EnumPropertyGrid, sReturnString, True)
                Dim bSuccess2 As Boolean = App.DialogHelper.SetEventHandler(My.Resources.EnumPropertyInputValue, "", False)
                GoTo TheEndOfTheEndOfTheEnd
            Else
                ' On success the display is reset, then closed with the same empty False call used
                ' on failure.
                App.DialogHelper.SetEventHandler(My.Resources.EnumPropertyResetZFactor, sReturnString, True)
                Dim bSuccess As Boolean = App.DialogHelper.SetEventHandler(My.Resources.EnumPropertyInputValue, "", False)
            End If
TheEndOfTheEndOfTheEnd:

        Catch exception1 As System.Exception
            message.AddError(2, "Error in Executing Function (" + Err.Description)
            If bProgressOpen Then App.DialogHelper.SetEventHandler(My.Resources.EnumPropertyInputValue, "", False)
        End Try
    End Sub

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing tells the framework to use its standard tool dialog.
            DialogCLSID = Nothing
        End Get
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = My.Resources.GPBuildPolygonZTINFunctionDis
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        GetRenderer = Nothing
    End Function

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The tool's name object comes from the shared name factory, keyed by 18.
            Return CType(App.NameFactory.CreateFunctionName(18), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 1009
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is the application's install directory joined to the help file
            ' name from resources.
            HelpFile = My.Application.Info.DirectoryPath & My.Resources.GpHelp1113
        End Get
    End Property

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided by the key table, not by the geoprocessing framework.
        IsLicensed = App.KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = "GPBuildPloygonZTIN.xml"
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = My.Resources.GPBuildPolygonZTIN
        End Get
    End Property

    ''' <summary>
    ''' Builds a new array on each call. The order of the Add calls fixes the indices that Validate
    ''' and Execute read, so reordering the parameters breaks both.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Custom control class used for the field parameter below in place of a plain field
            ' list.
            Dim TinDlgID As UID = New UIDClass
            Try
                TinDlgID.Value = My.Resources.TinValueControlDlg
                Dim pArrayParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Feature Class To Create the Triangles From Input
                Dim pEditparameterIn As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pEditparameterIn.DataType = New GPFeatureLayerType
                pEditparameterIn.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pEditparameterIn.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pEditparameterIn.DisplayName = My.Resources.ALPointInput
                pEditparameterIn.Name = My.Resources.ALPointInput1
                pEditparameterIn.Enabled = True
                pEditparameterIn.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArrayParameters.Add(pEditparameterIn)
                'Put the parameter catgory in for the triangles
                Dim pEditParameterOut As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter

                Dim pDEFeatureClassDatatype As IDEFeatureClassType = New DEFeatureClassType
                pEditParameterOut.DataType = pDEFeatureClassDatatype
                pEditParameterOut.Value = New DEFeatureClass
                pEditParameterOut.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pEditParameterOut.DisplayName = My.Resources.GPBuildPolygonZTINOutDis
                pEditParameterOut.Enabled = True
                pEditParameterOut.Name = My.Resources.GPBuildPolygonZTINOut
                pEditParameterOut.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArrayParameters.Add(pEditParameterOut)

                ' Field parameter that depends on the input parameter's name, so its choices come
                ' from the input's fields restricted to the listed numeric and geometry types.
                Dim pFieldsType As IGPDataType = New FieldType
                pEditParameterOut = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pEditParameterOut.DataType = pFieldsType
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeGeometry)
                pEditParameterOut.Domain = pFieldDomain
                pEditParameterOut.Value = New Field
                pEditParameterOut.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pEditParameterOut.DisplayName = My.Resources.GPShapeFieldNameDis
                pEditParameterOut.Enabled = True
                pEditParameterOut.AddDependency(My.Resources.ALPointInput1)
                pEditParameterOut.Name = My.Resources.GPShapeFieldNameDis1
                pEditParameterOut.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pEditParameterOut.ControlCLSID = TinDlgID
                pArrayParameters.Add(pEditParameterOut)

                ' Optional double read as parameter 3. An empty value is allowed, and Execute then
                ' uses 315.
                Dim pDoubleTypeZMin As New GPDoubleType
                pEditParameterOut = New GPParameter
                pEditParameterOut.DataType = pDoubleTypeZMin
                pEditParameterOut.Value = New GPDouble
                pEditParameterOut.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pEditParameterOut.DisplayName = My.Resources.GpZminDisplayName
                pEditParameterOut.Enabled = True
                pEditParameterOut.Name = My.Resources.GpZminDis
                pEditParameterOut.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomain4 As IGPNumericDomain = New GPNumericDomain
                numericDomain4.AllowEmpty = True
                numericDomain4.LowLimit = 0
                numericDomain4.LowLimitInclusive = True
                numericDomain4.SetHighLimit(True, 360)
                pEditParameterOut.Domain = CType(numericDomain4, IGPDomain)
                pArrayParameters.Add(pEditParameterOut)

                ' Optional double read as parameter 4, with an upper limit of 90. An empty value
                ' is allowed, and Execute then uses 45.
                Dim pDoubleTypeZMAX As New GPDoubleType
                pEditParameterOut = New GPParameter
                pEditParameterOut.DataType = pDoubleTypeZMAX
                pEditParameterOut.Value = New GPDouble
                pEditParameterOut.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pEditParameterOut.DisplayName = My.Resources.GPZMaxDisName
                pEditParameterOut.Enabled = True
                pEditParameterOut.Name = My.Resources.GpZMaxDis
                pEditParameterOut.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomain5 As IGPNumericDomain = New GPNumericDomain
                numericDomain5.AllowEmpty = True
                numericDomain5.LowLimit = 0
                numericDomain5.LowLimitInclusive = True
                numericDomain5.SetHighLimit(True, 90)
                pEditParameterOut.Domain = CType(numericDomain5, IGPDomain)
                pArrayParameters.Add(pEditParameterOut)

                ParameterInfo = pArrayParameters
            Catch ex As Exception
                ' Any failure while building the parameters returns Nothing, which Validate then
                ' reports through its own Catch block.
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Background support is decided by a native check each time it is read. The setter ignores any
    ''' assigned value.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.IsBackgroundEnabled()
        End Get

        Set(Value As Boolean)
        End Set
    End Property

#End Region

End Class
End Namespace
