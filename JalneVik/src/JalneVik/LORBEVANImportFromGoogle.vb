' Defines a geoprocessing tool that imports an input file into an output workspace through
' ImportFromGoogleWizard. ParameterInfo declares two required parameters, and both Validate and
' Execute rely on their order: index 0 is the input file and index 1 is the output workspace.
' Validate checks the supplied values against these definitions and adjusts the framework's
' per-parameter messages. Execute reads the same two values and derives an extension code from the
' workspace type and path suffix. It then runs two license checks and hands everything to
' ImportFileAndLayers, reporting failures only as GP messages.
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Namespace JalneVik
''' <summary>
''' The IGPFunction members supply definitions, validation and execution, while IGPToolBackground
''' only reports whether background runs are allowed.
''' </summary>
Public Class LORBEVANImportFromGoogle
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute both overwrite it for
    ''' each parameter, so it carries nothing meaningful between calls.
    ''' </summary>
    Dim pGPVal As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on its first call and reused afterwards.
    ''' </summary>
    Dim pBaseArray As IArray
    ''' <summary>
    ''' Created in the constructor so every later Validate or Execute can unpack values and check
    ''' existence through it.
    ''' </summary>
    Dim gpUtil As GPUtilities
    ''' <summary>
    ''' Replaced with a fresh wizard at the start of each Execute.
    ''' </summary>
    Dim m_ImportFromGoogleWizard As ImportFromGoogleWizard


    Sub New()
        gpUtil = New GPUtilities
    End Sub

    ''' <summary>
    ''' The setter ignores the assigned value; the getter reflects only what NativeMethods reports
    ''' at the time of the call.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(31906)
        End Get
    End Property
    Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(85), IName)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1073
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory and the resource string are joined with no separator
            ' inserted, so the resource string determines the rest of the path.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(172324)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5014)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function
    ''' <summary>
    ''' Builds a new array on every read; if anything throws while building it, callers receive
    ''' Nothing instead of an exception.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pGPParamArr As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPParam As IGPParameterEdit

                ' Index 0: the required input file, typed as a DEFile.
                pGPParam = New GPParameter
                pGPParam.DataType = New DEFileType
                pGPParam.Value = New DEFile
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ResourceLoader.GetString(172375)
                pGPParam.Enabled = True
                pGPParam.Name = ResourceLoader.GetString(172418)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArr.Add(pGPParam)

                ' Index 1: the required output workspace, declared with output direction.
                pGPParam = New GPParameter
                pGPParam.DataType = New DEWorkspaceType
                pGPParam.Value = New DEWorkspace
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = ResourceLoader.GetString(160156)
                pGPParam.Enabled = True
                pGPParam.Name = ResourceLoader.GetString(160189)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArr.Add(pGPParam)

                Return pGPParamArr

            Catch ex As Exception

                Return Nothing

            End Try

        End Get
    End Property
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pOutputfc As IFeatureClass = Nothing
        Dim gpMessage As IGPMessage
        Dim gpMessages As IGPMessages = New GPMessages
        Dim i As Integer
        Dim param As IGPParameter
        Dim value As IGPParameter
        Dim strMessage As String = String.Empty

        Try

            ' Runs on every validation pass, before any parameter is inspected.
            NativeMethods.Initialize()

            ' The base array is built once and kept. Execute reads the runtime values through its
            ' own local array, so a later Validate on this instance still compares against the
            ' parameter definitions.
            If pBaseArray Is Nothing Then
                pBaseArray = ParameterInfo
            End If

            ' The loop below reads message i for parameter i, so it depends on this result having
            ' one message per parameter in definition order.
            gpMessages = gpUtil.InternalValidate(pBaseArray, paramvalues, _
                updateValues, True, envMgr)

            ' Values in paramvalues are read in parallel with the definitions; an empty value
            ' keeps whatever message InternalValidate produced for it.
            For i = 0 To pBaseArray.Count - 1
                param = pBaseArray.Element(i)
                value = paramvalues.Element(i)
                pGPVal = gpUtil.UnpackGPValue(value)

                gpMessage = gpMessages.GetMessage(i)

                If Not pGPVal.IsEmpty Then
                    Select Case i
                        Case 0
                            ' A missing file replaces message 0 with an error. Otherwise the last
                            ' three characters are upper-cased and compared with two accepted
                            ' suffixes; for example, a path ending ".abc" is compared as "ABC".
                            If Not gpUtil.Exists(pGPVal) Then
                                gpMessages.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(171344))
                            ElseIf (UCase(Microsoft.VisualBasic.Right(pGPVal.GetAsText(), 3)) <> ResourceLoader.GetString(172433)) And (UCase(Microsoft.VisualBasic.Right(pGPVal.GetAsText(), 3)) <> ResourceLoader.GetString(171895)) Then
                                gpMessages.ReplaceError(i, 2, ResourceLoader.GetString(172440))
                            End If

                        Case 1

                            ' AddError appends a new error instead of replacing message 1, so any
                            ' message already at that index stays.
                            If Not gpUtil.Exists(pGPVal) Then
                                gpMessages.AddError(2, param.Name & ResourceLoader.GetString(171344))
                            End If

                            Dim pDE As IDataElement = pGPVal
                            Dim pPath As String = pDE.CatalogPath
                            Dim pExtension As String

                            ' The data type name selects which outputs are accepted. For the
                            ' second type, the last four characters of the catalog path must match
                            ' one of two resource strings, otherwise an error is added.
                            If pGPVal.DataType.Name = ResourceLoader.GetString(172491) Then
                                pExtension = ResourceLoader.GetString(62093)
                            ElseIf pGPVal.DataType.Name = ResourceLoader.GetString(172508) Then
                                If UCase(Microsoft.VisualBasic.Right(pPath, 4)) = ResourceLoader.GetString(68488) Or UCase(Microsoft.VisualBasic.Right(pPath, 4)) = ResourceLoader.GetString(68497) Then
                                    pExtension = ResourceLoader.GetString(66182)
                                Else
                                    gpMessages.AddError(2, param.Name & ResourceLoader.GetString(155366))
                                End If
                            Else
                                gpMessages.AddError(2, param.Name & ResourceLoader.GetString(155366))
                            End If

                            ' Only the framework's message at this index is rewritten, and only
                            ' when its text contains the given substring.
                            If gpMessage.Description.Contains(ResourceLoader.GetString(172531)) Then
                                gpMessages.ReplaceMessage(i, ResourceLoader.GetString(172560))
                            End If
                    End Select
                End If
            Next

            Return gpMessages

        Catch ex As Exception

            ' Any exception in the loop still returns the messages gathered so far, plus one error
            ' wrapping Err.Description.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages

        End Try

    End Function

    ''' <summary>
    ''' Never lets an exception escape: every failure ends as an error in message or as a native
    ''' notice.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFC As IFeatureClass = Nothing

        Try

            m_ImportFromGoogleWizard = New ImportFromGoogleWizard
            ' This local shadows the field, so the cached definitions used by Validate are left
            ' untouched.
            Dim pBaseArray As IArray = paramvalues

            Dim param As IGPParameter

            param = pBaseArray.Element(0)
            pGPVal = param.Value

            ' A value may arrive wrapped as a variable; unpacking yields the underlying value
            ' whose text is read next.
            If TypeOf pGPVal Is IGPVariable Then
                pGPVal = gpUtil.UnpackGPValue(pGPVal)
            End If

            Dim InputKMLFile As String = pGPVal.GetAsText()

            param = pBaseArray.Element(1)
            pGPVal = param.Value

            If TypeOf pGPVal Is IGPVariable Then
                pGPVal = gpUtil.UnpackGPValue(pGPVal)
            End If

            Dim OutputPathAndName As String = pGPVal.GetAsText()

            Dim pExtension As String = String.Empty
            Dim pDE As IDataElement = pGPVal
            Dim pPath As String = pDE.CatalogPath

            ' Mirrors the type check in Validate but maps to different resource strings.
            ' pExtension stays empty when neither the type nor the four-character suffix matches.
            If pGPVal.DataType.Name = ResourceLoader.GetString(172491) Then
                pExtension = ResourceLoader.GetString(127645)
            ElseIf pGPVal.DataType.Name = ResourceLoader.GetString(172508) Then
                If UCase(Microsoft.VisualBasic.Right(pPath, 4)) = ResourceLoader.GetString(68488) Then
                    pExtension = ResourceLoader.GetString(127691)
                ElseIf UCase(Microsoft.VisualBasic.Right(pPath, 4)) = ResourceLoader.GetString(68497) Then
                    pExtension = ResourceLoader.GetString(127658)
                End If
            End If

            Dim bNoticeShown As Boolean

            ' When this sum of LookupTables.Offsets entries is not 10, a notice is shown and the
            ' method returns without importing and without adding any GP error.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then

                bNoticeShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))

                Exit Sub

            End If

            ' A key that fails validation ends the run the same way, with the same notice and no
            ' GP error.
            If Not KeyTable.ValidateKey(KeyTable.GetKey()) Then

                Dim bLicenseNoticeShown As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))

                Exit Sub

            End If

            Dim Message1 As String

            Message1 = String.Empty

            ' A False result from the import becomes the only error reported; a True result leaves
            ' message without additions.
            If (m_ImportFromGoogleWizard.ImportFileAndLayers(InputKMLFile, OutputPathAndName, pExtension, False, Nothing) = False) Then
                message.AddError(2, ResourceLoader.GetString(172589) & Message1)
                Exit Sub

            End If

            Exit Sub

        Catch ex As Exception

            ' Exceptions from unpacking, path handling or the import are reported with
            ' Err.Description appended.
            message.AddError(2, ResourceLoader.GetString(172680) & Err.Description)

        End Try

    End Sub

End Class
End Namespace
