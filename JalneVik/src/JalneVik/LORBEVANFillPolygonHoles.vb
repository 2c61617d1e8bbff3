' Defines a geoprocessing tool that copies a polygon layer to a new feature class while filling
' interior holes up to an optional maximum area. The framework reads ParameterInfo for a
' three-parameter schema: an input polygon layer, an output feature class and an optional area.
' Validate checks those values and derives the output schema from the input's fields. Execute
' reads the same three positions and deletes an existing output only when overwriting is allowed.
' It then hands the work to PolygonGeneralizer.FillHolesByMaxSurface and reports the outcome
' through the messages object and DialogHelper status text.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework


Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports App

Namespace JalneVik
''' <summary>
''' Validate and Execute both address parameters by position 0, 1 and 2, so the order in which
''' ParameterInfo adds them is a contract shared by all three members.
''' </summary>
Public Class LORBEVANFillPolygonHoles : Implements IGPFunction, IGPToolBackground

#Region " Class Contructor "

    ''' <summary>
    ''' Holds no state of its own; the fields below start with their declared initial values.
    ''' </summary>
    Sub New()

    End Sub

#End Region


#Region "IGPToolBackground Members"

    ''' <summary>
    ''' The setter ignores the value. The getter asks NativeMethods.CanRunInBackground() on every read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
            'Do nothing here
        End Set
    End Property
#End Region


#Region "IGPFunction Members"


    ''' <summary>
    ''' m_value is reused as scratch for each parameter in both Validate and Execute, so it only
    ''' holds the last value read. m_paramvalues holds the parameter schema from Validate; Execute
    ''' reads the actual values from a local array.
    ''' </summary>
    Private m_value As IGPValue
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One helper instance is shared by Validate and Execute for unpacking, packing, existence
    ''' checks and deletion of values.
    ''' </summary>
    Private gpUtilities As GPUtilities = New GPUtilities

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.ane(40029)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name comes from NameFactory for the fixed id 104, and the tool's
            ' identity in the toolbox depends on that call.
            Return CType(NameFactory.GetFunctionName(104), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed topic number paired with the help file path returned by HelpFile.
            Return 1059
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application's install directory with a resource string appended
            ' directly, so that string has to supply any separator it needs.
            Return My.Application.Info.DirectoryPath & ResourceLoader.ane(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.ane(183745)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.ane(5883)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The result is returned on every call with no caching.
        Return KeyTable.ff()
    End Function

    ''' <summary>
    ''' Builds a new array on each read; Validate caches the first result in m_paramvalues. Any
    ''' exception yields Nothing, and Validate's loop then fails on Count and reports the general
    ''' error.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                'first parameter Features
                '
                Dim param As IGPParameterEdit = New GPParameterClass
                Dim featureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The domain admits only polygon geometry, so line or point layers are refused at
                ' the input parameter.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                param.DataType = New GPFeatureLayerType
                param.Domain = featureClassDomain
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.ane(153949)
                param.Name = ResourceLoader.ane(153976)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(param)

                ' second parameter
                '
                param = New GPParameterClass
                ' A data-element feature class is required here so that Validate can set its
                ' ShapeType and Fields to describe the output.
                param.DataType = New DEFeatureClassTypeClass
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ResourceLoader.ane(154003)
                param.Name = ResourceLoader.ane(154044)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(param)

                ' third parameter
                '
                param = New GPParameterClass
                ' The area is a double; leaving it empty is allowed because the parameter is
                ' optional and Execute treats a missing value as 0.
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.ane(183796)
                param.Enabled = True
                param.Name = ResourceLoader.ane(183859)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(param)


                Return parameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first, then walks each parameter and adds the tool's
    ''' own rules. When the output path is valid, it writes a derived output schema back into the
    ''' output parameter.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim message As IGPMessage
        Dim returnMessages As IGPMessages = New GPMessages
        Dim parameter As IGPParameter
        Dim inputParameter As IGPParameter

        Try
            NativeMethods.hu()

            Dim parm As String
            Dim fullPath As String
            Dim fileName As String
            Dim placeholder As Long
            Dim pClone As IClone
            Dim pDETable As IDETable
            Dim f As IFieldEdit
            Dim pInputFlds As IFieldsEdit
            Dim pOutFlds As IFieldsEdit
            Dim pOutFields As IFields
            Dim pOutputDE As IDEFeatureClass
            Dim pSrcFC As IDEFeatureClass
            Dim pInputvalue As IGPValue
            Dim pOutputValue As IGPValue
            Dim pInputParameter As IGPParameter
            Dim isGDBFC As Boolean

            ' The schema is built once and kept, so later validations compare against the same
            ' parameter objects.
            If m_paramvalues Is Nothing Then
                m_paramvalues = ParameterInfo
            End If

            ' InternalValidate yields one message per parameter index, which is why GetMessage(i)
            ' and ReplaceError(i, ...) below line up with the loop index.
            returnMessages = gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            For i = 0 To m_paramvalues.Count - 1
                parameter = m_paramvalues.Element(i)
                inputParameter = paramvalues.Element(i)
                m_value = gpUtilities.UnpackGPValue(inputParameter)
                message = returnMessages.GetMessage(i)

                ' Empty values get no custom checks, so an unset output or a blank optional area
                ' passes this loop.
                If Not m_value.IsEmpty Then
                    If i = 0 Then ' Input Feature Layer 
                        If gpUtilities.Exists(m_value) Then
                            parm = m_value.GetAsText
                            'Handle Parameter passed from Model Builder
                            If parm.Contains(ResourceLoader.ane(53818)) Then
                                ' Text containing the marker resource string is rewritten by
                                ' PathNormalizer before it is used as a path.
                                parm = PathNormalizer.Normalize(parm)
                            End If
                        End If
                    ElseIf i = 1 Then
                        fullPath = m_value.GetAsText
                        'Handle Parameter passed from Model Builder
                        If fullPath.Contains(ResourceLoader.ane(53818)) Then
                            fullPath = PathNormalizer.Normalize(fullPath)
                        End If

                        ' The workspace type string chooses how fields are converted below; an
                        ' empty result skips schema derivation entirely.
                        fileName = FieldHelper.GetWorkspaceType(fullPath)
                        If fileName <> String.Empty Then

                            pInputParameter = paramvalues.Element(0)
                            pInputvalue = gpUtilities.UnpackGPValue(pInputParameter)
                            ' When the input cannot be decoded, validation returns at once, so
                            ' index 2 is not checked on this pass.
                            pDETable = gpUtilities.DecodeDETable(pInputvalue)

                            If pDETable Is Nothing Then
                                Return returnMessages
                            End If
                            pSrcFC = pDETable

                            pInputFlds = pDETable.Fields
                            pClone = pInputFlds
                            ' The input's fields are cloned so that converting and adding fields
                            ' for the output never changes the input's field set.
                            pOutFlds = pClone.Clone

                            'Check if the format requires Special Fields
                            pOutFields = Nothing

                            ' There are three outcomes: one type gets shapefile field rules, two
                            ' types get geodatabase field rules, and any other type is an error.
                            If fileName = ResourceLoader.ane(62093) Then
                                pOutFields = FieldHelper.ToShapefileFields(CType(pOutFlds, IFields), Nothing)
                            ElseIf fileName = ResourceLoader.ane(66182) Or fileName = ResourceLoader.ane(62112) Then
                                ' isGDBFC starts as True and is passed to CheckOutputWorkspace. The error is raised
                                ' only when CheckOutputWorkspace returns True and the flag has become False.
                                isGDBFC = True
                                'Check if output is in a GDB
                                If FieldHelper.CheckOutputWorkspace(fullPath, isGDBFC) Then
                                    ' Stops at the first such error so that no output schema is
                                    ' packed for a rejected location.
                                    If isGDBFC = False Then
                                        returnMessages.ReplaceError(i, 2, parameter.DisplayName & ResourceLoader.ane(155214))
                                        Return returnMessages
                                    End If
                                End If
                                pOutFields = FieldHelper.ToGeodatabaseFields(CType(pOutFlds, IFields))
                            Else
                                ' An unrecognised workspace type is reported on the output
                                ' parameter, and validation ends here.
                                returnMessages.ReplaceError(i, 2, parameter.DisplayName & ResourceLoader.ane(155366))
                                Return returnMessages
                            End If

                            ' If a conversion helper returns Nothing, the unconverted clone is
                            ' kept as the output schema.
                            If pOutFields IsNot Nothing Then
                                pOutFlds = pOutFields
                            End If

                            ' FindField returns -1 when the name is absent, so the integer field
                            ' is added only once, even if the conversion already produced it.
                            placeholder = pOutFlds.FindField(ResourceLoader.ane(64580))
                            If placeholder = -1 Then
                                f = New ESRI.ArcGIS.Geodatabase.Field
                                f.Name = ResourceLoader.ane(64580)
                                f.Type = esriFieldType.esriFieldTypeInteger
                                pOutFlds.AddField(f)
                            End If

                            ' Works on a clone of the output value, gives it the input's shape
                            ' type and the derived fields, and packs it back into parameter 1.
                            ' This lets the framework and models see the output's structure before
                            ' Execute runs.
                            pClone = m_value
                            pOutputValue = pClone.Clone
                            pOutputDE = pOutputValue
                            pOutputDE.ShapeType = pSrcFC.ShapeType
                            pDETable = pOutputDE
                            pDETable.Fields = pOutFlds
                            pOutputValue = pDETable
                            gpUtilities.PackGPValue(pOutputValue, inputParameter)
                        End If
                    ElseIf i = 2 Then ' Maximum Hole Area
                        ' Zero is accepted and only negatives are flagged. Non-numeric text makes
                        ' CDbl throw, which the Catch below reports as a general error.
                        If (CDbl(m_value.GetAsText) < 0) Then
                            returnMessages.ReplaceError(i, 2, parameter.DisplayName & ResourceLoader.ane(153445))
                        End If
                    End If

                End If

            Next i
            Return returnMessages

        Catch ex As Exception

            ' Err.Description carries the text of the exception caught here.
            returnMessages.AddError(2, ResourceLoader.ane(153516) & Err.Description & ResourceLoader.ane(153523))
            Return returnMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the input layer, output path and area by position, and unpacks model variables at each
    ''' step. It refuses to overwrite unless the environment allows it, and it deletes an existing
    ''' output only after every check has passed. Only then does it run the hole filling.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) _
                Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim MaxHoleArea As Double
        Dim pInputFC As IFeatureClass = Nothing

        Dim bProgressOpen As Boolean = False
        Try
            ' From here on, a local array holds the actual parameter values; the cached schema stays.
            Dim m_paramvalues As IArray = paramvalues

            ' Get the input feature layer/table and its selection set if any.

            Dim gpParam As IGPParameter = m_paramvalues.Element(0)
            m_value = gpParam.Value

            Dim pOutputFC As IFeatureClass
            Dim outputFile As String
            Dim gpSettings As IGeoProcessorSettings
            Dim toolName As String
            Dim metaStr As String
            Dim pInputQuery As IQueryFilter

            ' If variable type value is sent from model builder, unpack it.
            If TypeOf m_value Is IGPVariable Then

                m_value = gpUtilities.UnpackGPValue(m_value)
            End If

            ' Decode input feature layer name and selection set if any.
            pInputQuery = Nothing
            ' DecodeFeatureLayer fills pInputFC and pInputQuery by reference from the layer value.
            gpUtilities.DecodeFeatureLayer(m_value, pInputFC, pInputQuery)

            ' get the output

            gpParam = m_paramvalues.Element(1)
            m_value = gpParam.Value

            ' If variable type value is sent from model builder, unpack it.
            If TypeOf m_value Is IGPVariable Then
                m_value = gpUtilities.UnpackGPValue(m_value)
            End If

            outputFile = m_value.GetAsText

            gpSettings = CType(envMgr, IGeoProcessorSettings)

            ' If output exists, check the overwriteOutput environment.

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here. Deleting it waits until after the checks
            ' below, so a failed check leaves the old output in place.
            If gpUtilities.Exists(m_value) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = m_value
                Else
                    message.AddError(2, outputFile & ResourceLoader.ane(153605))
                    ' Exits before any work or deletion when overwriting is not allowed.
                    Exit Sub
                End If
            End If

            gpParam = m_paramvalues.Element(2)
            m_value = gpParam.Value
            ' If variable type value is sent from model builder, unpack it.
            If TypeOf m_value Is IGPVariable Then

                m_value = gpUtilities.UnpackGPValue(m_value)
            End If

            ' Check input parameters.

            If IsNumeric(m_value.GetAsText) Then
                MaxHoleArea = CDbl(m_value.GetAsText)
                If (MaxHoleArea < 0) Then
                    MaxHoleArea = 0
                End If
            Else
                MaxHoleArea = 0
            End If

            ' Requires 2 × Offsets(5) + Offsets(2) + Offsets(9) to equal exactly 10. For example,
            ' 3, 2 and 2 give 6 + 2 + 2 = 10 and pass. Any other total ends the tool without
            ' adding an entry to message.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ht(ResourceLoader.ane(148))
                Exit Sub
            End If

            'Check for valid extension
            If Not KeyTable.gb(KeyTable.fd()) Then
                NativeMethods.ht(ResourceLoader.ane(148))
                Exit Sub
            End If

            ' pOutVal is set only when the output existed and overwriting was allowed, so the
            ' warning and deletion happen only in that case.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFile & ResourceLoader.ane(153542))
                gpUtilities.Delete(pOutVal)
            End If

            metaStr = ResourceLoader.ane(155425)
            ' The display name is captured once so the same text labels the status and error
            ' messages.
            toolName = DisplayName

            ' Status text is shown through DialogHelper.ShowMessage before the work starts. Both outcomes
            ' below end with a call that passes empty text and False.
            DialogHelper.ShowMessage(ResourceLoader.ane(155480), toolName, True)
            ' From here on the Catch knows a status was shown and must be closed.
            bProgressOpen = True

            ' The result is built from the input feature class, the output path, the maximum area
            ' and three resource strings. The input's selection query is not among the arguments.
            pOutputFC = PolygonGeneralizer.FillHolesByMaxSurface(pInputFC, outputFile, ResourceLoader.ane(54199), MaxHoleArea, _
                                       ResourceLoader.ane(58913), ResourceLoader.ane(58974))

            ' A result of Nothing from FillHolesByMaxSurface is reported as a failure, with the tool name in the
            ' error.
            If (pOutputFC Is Nothing) Then
                ' The tool name sits between two resource strings in the error, with metaStr
                ' appended last.
                message.AddError(2, ResourceLoader.ane(153836) & toolName & metaStr)
                DialogHelper.ShowMessage(ResourceLoader.ane(54021), toolName, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                Exit Sub
            Else
                ' The success path shows its status text and then makes the same closing call as
                ' the failure path.
                DialogHelper.ShowMessage(ResourceLoader.ane(54127), toolName, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            End If

        Catch e As Exception
            ' The closing status call is made only when bProgressOpen shows the status was opened,
            ' so a failure during parameter reading shows no dialog.
            message.AddError(2, ResourceLoader.ane(183876) & Err.Description)
            If bProgressOpen Then DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
