' Defines a geoprocessing tool that takes two feature layers and a table of field names, and
' passes the feature classes (in parameter order) and the names to FieldHelper.CopyFields.
' ParameterInfo builds a three-parameter template. Validate caches that template on its first call
' and checks the user's values against it through GPUtilities.InternalValidate. Execute then
' unpacks the parameters by the same indices: 0 and 1 are the layers and 2 is the field table. The
' gpValue field is scratch storage overwritten by both Validate and Execute, so it carries nothing
' meaningful between calls, and Execute runs two licence checks before any copying.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the framework can ask
''' whether the tool may run in the background.
''' </summary>
Public Class LORBEVANCopyFields
    Implements IGPFunction, IGPToolBackground
#Region "Class Constructor"
    ''' <summary>
    ''' Nothing to initialise here; the GPUtilities helper is created by its field initializer when
    ''' the instance is built.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region
    ''Fields
    Private gpValue As IGPValue
    Private m_paramvalues As IArray
    ''' <summary>
    ''' A single GPUtilities per instance, shared by Validate and Execute for unpacking values,
    ''' existence tests and decoding feature layers.
    ''' </summary>
    Private gpUtilities As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
#Region "Method for IGPToolBackground Interface"
    ''' <summary>
    ''' The getter defers entirely to NativeMethods, and the setter discards the assigned value, so
    ''' a caller cannot change what is reported.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(value As Boolean)

        End Set
    End Property
#End Region
#Region "Method for IGPFunction Interface"
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Return ChrW(50431) & ChrW(45572) & ChrW(45208) & " " & ChrW(51077) & ChrW(47141) & " " & ChrW(47928) & ChrW(51088) & ChrW(51032) & " " & ChrW(51333) & ChrW(47448) & ChrW(51012) & " " & ChrW(45940) & ChrW(51060) & ChrW(53552) & ChrW(49464) & ChrW(51060) & ChrW(53944) & ChrW(51032) &
                   " " & ChrW(46356) & ChrW(51008) & ChrW(51032) & " " & ChrW(54364) & ChrW(46300) & ChrW(47532) & ChrW(53944) & ChrW(47484) & ChrW(51032) & " " & ChrW(49548) & ChrW(49457) & ChrW(51012) & " " & ChrW(51077) & ChrW(47141) & ChrW(54633) & ChrW(47785) & ChrW(51060) & " " & ChrW(47928) & ChrW(51088) & ChrW(50640) & ChrW(44228) & ChrW(52376) & " " & ChrW(48373) & ChrW(49324) & ChrW(54633) & ChrW(45768) & ChrW(45796)

        End Get
    End Property
    ''' <summary>
    ''' The tool's name object comes from NameFactory for a fixed code rather than being built here.
    ''' </summary>
    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim factoryCode As Integer = 125
            Return CType(NameFactory.GetFunctionName(factoryCode), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1038
        End Get
    End Property
    ''' <summary>
    ''' The fixed string is appended directly to the application's DirectoryPath with no separator
    ''' added, so that path must already end in one for the help file to resolve.
    ''' </summary>
    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ChrW(47928) & ChrW(49436) & ChrW(46104) & ChrW(51648) & ChrW(49884) & ChrW(49828) & ChrW(44592) & ChrW(44048) & ChrW(48152) & ChrW(50508) & ChrW(44256) & ChrW(47532) & ChrW(51648) & ChrW(46972) & ChrW(54924) & ChrW(51068) & ChrW(46120) & ChrW(50864) &
                   ChrW(46972) & ChrW(51060) & ChrW(46652) & ChrW(48320) & ChrW(51060) & ChrW(51648) & ChrW(51012) & ChrW(44432) & ChrW(45733) & ChrW(54616) & ChrW(44592)
        End Get
    End Property
    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ChrW(51077) & ChrW(47141) & ChrW(54633) & ChrW(47785) & ChrW(44284) & ChrW(32) & ChrW(48324) & ChrW(54805) & ChrW(49437) & ChrW(50640) & ChrW(32) & ChrW(50480) & ChrW(44032) & ChrW(46608) & ChrW(45716) & ChrW(53944) & ChrW(47484) & ChrW(51032) &
                   " " & ChrW(54633) & ChrW(47785) & ChrW(51012) & ChrW(32) & ChrW(51077) & ChrW(47141) & ChrW(54633) & ChrW(47785) & ChrW(51060) & ChrW(32) & ChrW(50630) & ChrW(49884) & ChrW(48712) & ChrW(46991) & ChrW(49828) & ChrW(51004) & ChrW(53076) & ChrW(50752) &
                   " " & ChrW(46146) & ChrW(51068) & ChrW(52824) & "."
        End Get
    End Property
    ''' <summary>
    ''' This is the internal tool name, separate from the text DisplayName returns.
    ''' </summary>
    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "CopyFields"
        End Get
    End Property
    ''' <summary>
    ''' Returning Nothing supplies no custom dialog class for the tool.
    ''' </summary>
    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Dim u As ESRI.ArcGIS.esriSystem.UID = Nothing
            Return u
        End Get
    End Property
    ''' <summary>
    ''' No parameter gets a custom renderer.
    ''' </summary>
    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' The licence decision is delegated wholly to KeyTable.ff; a False result marks the tool as
    ''' unlicensed to the framework.
    ''' </summary>
    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.ff()
    End Function
    ''' <summary>
    ''' A new array is built on every read. The order of the Add calls fixes the indices that
    ''' Validate and Execute rely on, so reordering parameters means changing both. Any exception
    ''' returns Nothing, and the first Validate then fails on m_paramvalues.Count and reports
    ''' through its Catch.
    ''' </summary>
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim [paramArray] As IArray
            Dim fclsDom As IGPFieldDomain
            Dim gpParam As IGPParameterEdit
            Dim uid As UID = New UIDClass
            Try
                ' This UID is assigned only to the field-map parameter, as its ControlCLSID.
                uid.Value = ChrW(52852) & ChrW(54588) & ChrW(52824)
                [paramArray] = New ESRI.ArcGIS.esriSystem.Array

                'Input Feature Class
                gpParam = New GPParameterClass
                gpParam.DataType = New GPFeatureLayerType
                ' The value starts as an empty layer, so Validate's IsEmpty test skips this
                ' parameter until the user picks one.
                gpParam.Value = New GPFeatureLayer
                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ChrW(50896) & ChrW(47932) & ChrW(48516) & ChrW(49437) & ChrW(46020) & ChrW(51032) & ChrW(32) & ChrW(51077) & ChrW(47141) & ChrW(46309) & ChrW(51592) & ChrW(50896) & ChrW(48376) & ChrW(47196) & ChrW(50612) & ChrW(47196) & ChrW(51060)
                gpParam.Name = ChrW(51077) & ChrW(47141) & ChrW(46309) & ChrW(51592) & ChrW(50896) & ChrW(48376) & ChrW(47196)
                gpParam.Enabled = True
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(gpParam)

                'Field source Feature Class
                gpParam = New GPParameterClass
                gpParam.DataType = New GPFeatureLayerType
                gpParam.Value = New GPFeatureLayer
                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ChrW(52636) & ChrW(47141) & " " & ChrW(49324) & ChrW(50857) & ChrW(54868) & ChrW(54616) & ChrW(52628) & ChrW(44032) & ChrW(46108) & " " & ChrW(51077) & ChrW(47141) & ChrW(46309) & ChrW(51592)
                ' This name matches the string passed to AddDependency for the field-map
                ' parameter, so the field choices are drawn from this layer; renaming either one
                ' breaks the link.
                gpParam.Name = ChrW(52636) & ChrW(47141) & ChrW(46309) & ChrW(51592)
                gpParam.Enabled = True
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(gpParam)

                'Field Map
                gpParam = New GPParameterClass
                Dim fieldMapUID As New ESRI.ArcGIS.esriSystem.UID
                fieldMapUID.Value = ChrW(51221) & ChrW(49440) & ChrW(47588)
                Dim fieldMapType As IGPValueTableType = New GPValueTableType
                Dim fieldType As IGPDataType = New FieldType
                ' The domain limits selectable fields to six types: small integer, integer,
                ' single, double, string and date. Fields of any other type, such as geometry or
                ' blob, are not offered.
                fclsDom = New GPFieldDomain
                fclsDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                fclsDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                fclsDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                fclsDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                fclsDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                fclsDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate)
                gpParam.Domain = fclsDom

                ' The value-table type gets one column of field type, with width 10 and the
                ' field-map UID as that column's control.
                fieldMapType.AddDataType(fieldType, ChrW(54589) & ChrW(49340) & ChrW(32) & ChrW(51060) & ChrW(47492) & "1", 10, fieldMapUID)

                ' The starting table has the same single column and no rows, so Execute rejects
                ' the run until the user adds at least one row.
                Dim valTable As IGPValueTable = New GPValueTable
                valTable.AddDataType(fieldType)
                gpParam.DataType = fieldMapType
                gpParam.Value = valTable
                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ChrW(51221) & ChrW(49440) & ChrW(47588)
                gpParam.Enabled = True
                ' The dependency ties this parameter to the second layer parameter by its Name,
                ' not its index.
                gpParam.AddDependency(ChrW(52636) & ChrW(47141) & ChrW(46309) & ChrW(51592))
                gpParam.Name = "Output_Fields"
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                gpParam.ControlCLSID = uid
                [paramArray].Add(gpParam)

                Return [paramArray]
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Framework checks come first, through InternalValidate. The loop then pairs each template
    ''' parameter with the user's parameter at the same index. For the two layer parameters it
    ''' unpacks the value and, if it is non-empty and exists, reads its text for PathNormalizer.
    ''' </summary>
    Function Validate(ByVal paramValues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessages()
        Try
            ' Any exception thrown by this native call falls into the Catch below and becomes an
            ' error message, not an unhandled failure.
            NativeMethods.hu()
            ' ParameterInfo builds a new array on every call, so the template is cached on the
            ' first Validate. Execute reads the run's values from its own local array, so any
            ' Validate after that still compares against the template.
            If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo

            ' This replaces the messages object created above with the one InternalValidate
            ' returns, which GetMessage(i) below indexes per parameter.
            gpMessages = gpUtilities.InternalValidate(m_paramvalues, paramValues, updateValues, True, envMgr)

            ' The bound comes from the template's three parameters, so paramValues must hold at
            ' least that many elements or Element(i) throws.
            For i As Integer = 0 To (m_paramvalues.Count - 1)
                Dim gpParam As IGPParameter = DirectCast(m_paramvalues.Element(i), IGPParameter)
                Dim inputParam As IGPParameter = DirectCast(paramValues.Element(i), IGPParameter)
                gpValue = gpUtilities.UnpackGPValue(inputParam)
                Dim paramMessage As IGPMessage = gpMessages.GetMessage(i)
                If Not gpValue.IsEmpty Then
                    If i = 0 Then
                        If gpUtilities.Exists(gpValue) Then
                            Dim strPath As String = gpValue.GetAsText
                            If strPath.Contains(ChrW(58)) Then
                                strPath = PathNormalizer.Normalize(strPath)
                            End If
                        End If
                    ElseIf i = 1 Then
                        If gpUtilities.Exists(gpValue) Then
                            Dim strPath As String = gpValue.GetAsText
                            If strPath.Contains(ChrW(58)) Then
                                strPath = PathNormalizer.Normalize(strPath)
                            End If
                        End If
                    End If
                End If

            Next
            Return gpMessages
        Catch ex As Exception
            ' The error uses code 2 and quotes Err.Description. The messages are returned, not
            ' rethrown, so the failure is reported instead of escaping.
            gpMessages.AddError(2, ChrW(51077) & ChrW(47141) & " " & ChrW(54028) & ChrW(46972) & ChrW(48120) & ChrW(53552) & ChrW(45320) & ChrW(51032) & " " & ChrW(49548) & ChrW(49457) & ChrW(44284) & ChrW(51221) & ChrW(50640) & ChrW(50436) & ChrW(32) & ChrW(56) & ChrW(50628) & ChrW(50640) & ChrW(32) & ChrW(50724) & ChrW(47448) & ChrW(32) & ChrW(48156) & ChrW(49373) & ChrW(54616) & ChrW(50619) & ChrW(49845) & ChrW(45768) & ChrW(45796) & ChrW(46) & ChrW(32) & ChrW(34) & Err.Description & ChrW(34) & ChrW(32))
            Return gpMessages
        End Try
    End Function
    ''' <summary>
    ''' Decodes the two layers to feature classes and collects the field names. Two licence checks
    ''' follow, then the copy, with progress shown through DialogHelper; errors go into message.
    ''' </summary>
    Sub Execute(ByVal paramValues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim gpParam As IGPParameter
        Dim pInputFClass As IFeatureClass = Nothing
        Dim pInsertFClass As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter
        Dim bStatusShown As Boolean = False

        Try
            Dim m_paramvalues As IArray = paramValues
            ' Index 0 is the first layer parameter. A value wrapped in an IGPVariable is unpacked
            ' to the underlying value before decoding.
            gpParam = m_paramvalues.Element(0)
            gpValue = gpParam.Value

            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If
            pQueryFilter = Nothing
            ' DecodeFeatureLayer fills pInputFClass and also a query filter. The filter is reset
            ' to Nothing before each decode and is not passed to CopyFields.
            gpUtilities.DecodeFeatureLayer(gpValue, pInputFClass, pQueryFilter)

            gpParam = m_paramvalues.Element(1)
            gpValue = gpParam.Value

            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If
            pQueryFilter = Nothing
            gpUtilities.DecodeFeatureLayer(gpValue, pInsertFClass, pQueryFilter)

            gpParam = m_paramvalues.Element(2)
            gpValue = gpParam.Value

            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If

            Dim pListOfFields As New List(Of String)
            ' The field table is read as a single column. Only column 0 of each row is used, and
            ' empty cells are skipped, so three rows with one empty cell yield two names.
            ' Duplicate names are kept as entered.
            Dim outputSet As IGPValueTable = gpValue
            ' With no rows the run ends here with an error, before the licence checks or any
            ' dialog.
            If outputSet.RecordCount = 0 Then
                message.AddError(2, ChrW(50836) & ChrW(44396) & ChrW(51204) & ChrW(54633) & ChrW(47785) & ChrW(32) & ChrW(54233) & ChrW(46300) & ChrW(47484) & ChrW(32) & ChrW(49440) & ChrW(53469) & ChrW(54644) & ChrW(51452) & ChrW(49464) & ChrW(50836) & ChrW(46))
                Return
            End If
            For recordIndex As Integer = 0 To outputSet.RecordCount - 1
                Dim outputValue As IGPValue = outputSet.GetValue(recordIndex, 0)
                If Not outputValue.IsEmpty Then
                    Dim fieldNameString As String = outputValue.GetAsText
                    pListOfFields.Add(fieldNameString)
                End If
            Next

            ' Unless 2 × Offsets(5) + Offsets(2) + Offsets(9) equals 10, the tool calls
            ' NativeMethods.ht and exits without adding any message, so the run ends silently.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim b As Boolean = NativeMethods.ht(ChrW(148))
                Exit Sub
            End If
            ' This second licence check, KeyTable.gb applied to KeyTable.fd, exits the same silent
            ' way when it returns False.
            If Not KeyTable.gb(KeyTable.fd()) Then
                Dim b2 As Boolean = NativeMethods.ht(ChrW(148))
                Exit Sub
            End If
            ' The caption is reused for every dialog below and inside the failure text.
            Dim messageCaption As String = DisplayName
            Dim successFailed As String = ChrW(32) & ChrW(49440) & ChrW(54805) & ChrW(44284) & ChrW(32) & ChrW(49892) & ChrW(54060) & ChrW(54640)
            DialogHelper.ShowMessage(ChrW(51312) & ChrW(51064) & ChrW(32) & ChrW(47586) & ChrW(50612) & ChrW(51012) & ChrW(32) & ChrW(52635) & ChrW(44032) & ChrW(54633) & ChrW(45768) & ChrW(45796) & ChrW(33), messageCaption, True)
            ' The flag is set only after the first dialog, so the Catch shows the closing dialog
            ' only when the opening one has been shown.
            bStatusShown = True

            ' The feature classes go in parameter order (first layer, then second) with the
            ' collected names. A False result is handled as failure below.
            Dim success As Boolean = FieldHelper.CopyFields(pInputFClass, pInsertFClass, pListOfFields)
            ' On failure an error is added and two dialogs are shown before returning. The success
            ' dialogs below are then skipped.
            If Not success = True Then
                message.AddError(2, ChrW(51064) & ChrW(54024) & ChrW(47700) & ChrW(49324) & ChrW(51648) & ChrW(47484) & ChrW(32) & ChrW(32) & messageCaption & successFailed)
                DialogHelper.ShowMessage(ChrW(51077) & ChrW(47141) & ChrW(54028) & ChrW(46972) & ChrW(48120) & ChrW(53552) & ChrW(45320) & ChrW(46308) & ChrW(51032) & ChrW(32) & ChrW(51088) & ChrW(49464) & ChrW(44592) & ChrW(47581) & ChrW(51012) & ChrW(32) & ChrW(54924) & ChrW(51012) & ChrW(49884) & ChrW(53412) & ChrW(32) & ChrW(50724) & ChrW(47448), messageCaption, True)
                DialogHelper.ShowMessage("Input Feature Class: ", "", False)
                Return
            End If
            ' The success path shows its dialogs but adds nothing to message.
            DialogHelper.ShowMessage("", messageCaption, True)
            DialogHelper.ShowMessage("Input Feature Class: ", "", False)


        Catch ex As Exception
            ' Any exception after the decoding starts lands here as a code 2 error with
            ' Err.Description appended.
            message.AddError(2, ChrW(50689) & ChrW(50629) & ChrW(49688) & ChrW(54689) & ChrW(32) & ChrW(49892) & ChrW(54060) & ChrW(40) & ChrW(51089) & ChrW(50630) & ChrW(32) & ChrW(53636) & ChrW(49828) & ChrW(57) & ChrW(41) & ChrW(34) & Err.Description)
            If bStatusShown Then DialogHelper.ShowMessage("Input Feature Class: ", "", False)
        End Try

    End Sub
#End Region

End Class
End Namespace
