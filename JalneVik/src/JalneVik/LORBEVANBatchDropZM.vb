' Geoprocessing tool that takes a table of feature layers, a target workspace path and an optional
' suffix, and hands the decoded feature classes to FeatureClassBuilder2.RemoveZm. ParameterInfo
' defines the three parameters in a fixed order, and both Validate and Execute read values by
' index 0, 1 and 2, so that order must stay in step across all three. Validate builds and caches
' the definitions on its first call, then checks that the folder holding the workspace exists and
' is not read-only. Execute unpacks the values, passes two license gates, and wraps the RemoveZm
' call in status updates through DialogHelper. Failures are reported through the messages object,
' not thrown.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Reflection
Imports System.Runtime.InteropServices.CustomMarshalers
Imports CYVOVOCommonApp
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.DataManagementTools
Imports System.IO
Imports App

Namespace JalneVik
Public Class LORBEVANBatchDropZM
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Scratch holder that is overwritten each time a parameter value is unpacked in Validate or
    ''' Execute, so nothing read from it carries over between calls.
    ''' </summary>
    Private _value As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, built once and reused by later Validate calls;
    ''' Execute declares a local of the same name, which hides this field.
    ''' </summary>
    Private _paramArray As IArray
    Private gp As New GPUtilities

    ''' <summary>
    ''' Background support is read from NativeMethods.IsBackgroundEnabled on every get; the setter
    ''' ignores any value assigned.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(23307)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.GetToolName(60)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1136
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(160104)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3951)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' The framework's license answer comes from KeyTable.IsValid alone; Execute makes its own
    ''' license checks again before doing any work.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsValid()
    End Function
    ''' <summary>
    ''' Builds a new array of three definitions on every read: index 0 is a required value table
    ''' whose single column takes feature layers and uses the custom control named by uid, index 1
    ''' is a required workspace, and index 2 is an optional string. Any exception returns Nothing
    ''' instead of a partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim pParam As IGPParameterEdit
            Dim pDataType As IGPDataType
            Dim uid As New UID
            Try


                uid.Value = ResourceLoader.GetString(158667)

                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim valueTableType As IGPValueTableType = New GPValueTableType
                pDataType = New GPFeatureLayerType
                ' 100 is the column width passed along with the column's display name.
                valueTableType.AddDataType(pDataType, ResourceLoader.GetString(160145), 100, Nothing)
                pParam = New GPParameter
                pParam.DataType = valueTableType
                ' The default value is a value table with the same column type, so the parameter
                ' starts empty but already typed.
                Dim valueTable As IGPValueTable = New GPValueTable
                valueTable.AddDataType(pDataType)
                pParam.Value = valueTable
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(153949)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(153976)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = uid
                [paramArray].Add(pParam)


                pParam = New GPParameter
                pParam.DataType = New DEWorkspaceType
                pParam.Value = New DEWorkspaceClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(160156)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(160189)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pParam)

                pParam = New GPParameter
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(160216)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(160229)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(pParam)


                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Runs the framework's standard validation first and then adds one check, on the workspace
    ''' parameter only; parameters 0 and 2 get no further checks. Message indexes match parameter
    ''' indexes, which is why ReplaceError is called with i.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim _message As IGPMessages = New GPMessages

        Dim fc As IFeatureClass = Nothing

        Try


            NativeMethods.Prepare()
            ' Definitions are created lazily and then reused, because ParameterInfo creates new
            ' objects on every read.
            If _paramArray Is Nothing Then _paramArray = ParameterInfo
            _message = gp.InternalValidate(_paramArray, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            Dim param As IGPParameter
            Dim pv As IGPParameter
            For i = 0 To _paramArray.Count - 1
                param = _paramArray.Element(i)
                pv = paramvalues.Element(i)
                _value = gp.UnpackGPValue(pv)
                Dim m As IGPMessage = _message.GetMessage(i)
                ' Empty values are left to InternalValidate, which already applies the required
                ' and optional rules.
                If Not _value.IsEmpty() Then
                    If i = 0 Then

                    ElseIf i = 1 Then
                        'validate gdb
                        Dim gdb As String = _value.GetAsText()

                        ' A path containing the text from resource 53818 is rewritten by
                        ' PathNormalizer before it is used as a file system path.
                        If gdb.Contains(ResourceLoader.GetString(53818)) Then gdb = PathNormalizer.CorrectSqlStringGb(gdb)

                        Dim fInfo As DirectoryInfo = AppServices.ComputerInstance.FileSystem.GetDirectoryInfo(gdb)

                        ' The checks apply to the parent folder, not the path itself; for
                        ' C:\data\out.gdb the folder tested is C:\data.
                        fInfo = fInfo.Parent

                        If fInfo.Exists Then
                            ' Attributes is a flag set, so the bitwise And is nonzero only when
                            ' the read-only bit is set; the error then replaces this parameter's
                            ' message with code 2.
                            If ((fInfo.Attributes And FileAttributes.ReadOnly) > 0) Then
                                _message.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(160242) & fInfo.Name & ResourceLoader.GetString(160261))
                                Exit For
                            End If

                        Else
                            _message.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(160242) & fInfo.Name & ResourceLoader.GetString(160288))
                            Exit For
                        End If
                    ElseIf i = 2 Then

                    End If
                End If

            Next

            Return _message

        Catch
            ' Any exception raised during validation becomes one error built from Err.Description
            ' between two resource strings, and the messages gathered up to that point are
            ' returned with it.
            _message.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return _message
        End Try
    End Function

    ''' <summary>
    ''' Reads the three values by index, collects feature classes, checks the license, then calls
    ''' RemoveZm with the status dialog shown around it.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pfd As IFeatureClass = Nothing
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim bStatusShown As Boolean = False
        Try
            ' A local _paramArray holds the run's values; the field shared with Validate keeps the
            ' parameter definitions.
            Dim _paramArray As IArray = paramvalues
            Dim pvTmp As IGPParameter


            pvTmp = _paramArray.Element(0)
            _value = pvTmp.Value

            ' A parameter bound to a variable holds an IGPVariable, and UnpackGPValue returns the
            ' value underneath it.
            If TypeOf _value Is IGPVariable Then
                _value = gp.UnpackGPValue(_value)
            End If

            Dim fcOutV As IGPValueTable
            fcOutV = _value
            ' VB array bounds are inclusive, so with 3 records the array has slots 0 to 3 and the
            ' last slot stays Nothing. Slots for empty rows, or for layers that gp.Exists rejects,
            ' also stay Nothing and are passed on to RemoveZm that way.
            Dim pFcArray As IFeatureClass() = New IFeatureClass(fcOutV.RecordCount) {}

            For i As Integer = 0 To fcOutV.RecordCount - 1
                Dim value As IGPValue = fcOutV.GetValue(i, 0)

                If Not value.IsEmpty() Then
                    Dim exists As Boolean = gp.Exists(value)

                    If exists Then
                        Dim pQf As IQueryFilter = Nothing

                        ' DecodeFeatureLayer fills pFeatureClass and pQf by reference; the query
                        ' filter is not passed to RemoveZm.
                        gp.DecodeFeatureLayer(value, pFeatureClass, pQf)
                        pFcArray(i) = pFeatureClass

                    End If

                End If

            Next


            pvTmp = _paramArray.Element(1)
            _value = pvTmp.Value
            If TypeOf _value Is IGPVariable Then _value = gp.UnpackGPValue(_value)
            ' The path is taken as text exactly as given; the normalization that Validate applies
            ' is not repeated here.
            Dim gdb As String = _value.GetAsText()

            pvTmp = _paramArray.Element(2)
            _value = pvTmp.Value
            If TypeOf _value Is IGPVariable Then
                _value = gp.UnpackGPValue(_value)
            End If
            ' The suffix text, which may be empty since the parameter is optional, goes to
            ' RemoveZm unchanged.
            Dim suffix As String = _value.GetAsText()


            ' Two gates must pass, an arithmetic check over LookupTables.Offsets and a KeyTable
            ' feature check. Failing either one shows the license message and returns without
            ' adding anything to message.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Return
            Else
                If Not KeyTable.HasFeature(KeyTable.FeatureLevel()) Then
                    NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                    Return
                End If
            End If

            Dim operationName As String = ResourceLoader.GetString(155425)
            Dim toolName As String = DisplayName
            ' The status dialog is opened before the work starts, and bStatusShown lets the Catch
            ' block reset it only if this call was reached.
            DialogHelper.SetParam(ResourceLoader.GetString(155480), toolName, True)
            bStatusShown = True
            ' A False result means failure, and no exception is raised for it.
            Dim remove As Boolean = FeatureClassBuilder2.RemoveZm(pFcArray, gdb, suffix, operationName, False, Nothing)
            If Not remove Then
                ' On failure an error naming the tool and operation is added, then the dialog gets
                ' a second update and finally the SetParam call with an empty string and False,
                ' the same call the Catch block makes.
                message.AddError(2, ResourceLoader.GetString(153836) & toolName & operationName)

                DialogHelper.SetParam(ResourceLoader.GetString(54021), toolName, True)
                DialogHelper.SetParam(ResourceLoader.GetString(54036), "", False)
                Return
            Else
                DialogHelper.SetParam(ResourceLoader.GetString(54127), toolName, True)
                DialogHelper.SetParam(ResourceLoader.GetString(54036), "", False)
            End If

        Catch
            ' An exception becomes an error with Err.Description, and the dialog is reset only
            ' when it had already been opened.
            message.AddError(2, ResourceLoader.GetString(160319) + Err.Description)
            If bStatusShown Then DialogHelper.SetParam(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
