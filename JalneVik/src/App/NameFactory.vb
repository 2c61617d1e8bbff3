Imports System.Reflection
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports JalneVik

Namespace App
''' <summary>
''' The geoprocessing names of the tools. A tool reports as its FullName the name of its index n in
''' LORBEVANFactory's list; the name carries the factory key of that index and the factory, so the
''' host (or opening the name) gets the tool back from LORBEVANFactory.GetFunction.
''' </summary>
Module NameFactory

    ''' <summary>Index to factory key, read once from LORBEVANFactory (see ReadFactoryKeys).</summary>
    Private m_Keys As Dictionary(Of Integer, String)
    Private ReadOnly m_Lock As New Object
    ''' <summary>Set while ReadFactoryKeys asks the factory: GetGPName then only notes its index.</summary>
    <ThreadStatic> Private m_Probing As Boolean
    <ThreadStatic> Private m_ProbeIndex As Integer

    ''' <summary>
    ''' The GP name of the tool with index n: its Name is the factory key that LORBEVANFactory maps to
    ''' n, its Factory a LORBEVANFactory. Nothing for an index the factory maps no key to.
    ''' </summary>
    Public Function GetGPName(ByVal n As Integer) As IGPName
        If m_Probing Then
            m_ProbeIndex = n
            Return Nothing
        End If
        Dim key As String = Nothing
        If Not FactoryKeys().TryGetValue(n, key) Then Return Nothing
        Dim factory As IGPFunctionFactory = New LORBEVANFactory
        Dim gpName As IGPName = New GPFunctionName
        gpName.Name = key
        gpName.Factory = factory
        Dim tool As IGPFunction = factory.GetFunction(key)
        gpName.DisplayName = If(tool Is Nothing, key, tool.DisplayName)
        Return gpName
    End Function

    Private Function FactoryKeys() As Dictionary(Of Integer, String)
        SyncLock m_Lock
            If m_Keys Is Nothing Then m_Keys = ReadFactoryKeys()
            Return m_Keys
        End SyncLock
    End Function

    ''' <summary>
    ''' The factory's own mapping turned round: every string constant of LORBEVANFactory.GetFunctionName
    ''' (an ldstr in its IL) is asked of that method, and the index it hands GetGPName for the key is
    ''' noted. The keys and indices are thus written only in the factory.
    ''' </summary>
    Private Function ReadFactoryKeys() As Dictionary(Of Integer, String)
        Dim keys As New Dictionary(Of Integer, String)
        Dim factory As IGPFunctionFactory = New LORBEVANFactory
        Dim method As MethodInfo = GetType(LORBEVANFactory).GetMethod("GetFunctionName", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim il() As Byte = method.GetMethodBody().GetILAsByteArray()
        m_Probing = True
        Try
            For i As Integer = 0 To il.Length - 5
                ' ldstr is 0x72 followed by a user-string token, whose top byte is 0x70.
                If il(i) <> &H72 OrElse il(i + 4) <> &H70 Then Continue For
                Dim key As String
                Try
                    key = method.Module.ResolveString(BitConverter.ToInt32(il, i + 1))
                Catch ex As ArgumentException
                    Continue For
                End Try
                m_ProbeIndex = -1
                factory.GetFunctionName(key)
                If m_ProbeIndex >= 0 AndAlso Not keys.ContainsKey(m_ProbeIndex) Then keys.Add(m_ProbeIndex, key)
            Next
        Finally
            m_Probing = False
        End Try
        Return keys
    End Function

    ' The tools ask for their name by these names as well; each gives GetGPName(n).
#Region "Names of GetGPName"
    Public Function GetFunctionName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CreateName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CreateFunctionName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CreateToolName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetToolName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetNameObject(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetMyFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetFullNameObject(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CreateFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetToolFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function mLorbeVanTools(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function createTypeName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function Create(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function ToolName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function gFullName_dim(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function FunctionName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function AddNametoProject(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function ETGetFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CreateFunctionFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function LORBEVANGetToolName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function MakeToolFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetGPFunctionFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CreetUIDByString(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function EnumGPFullName_BtwNumbers(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GPToolArray(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetNewName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetFunctionToolFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function ReturnWizardToolName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetET_DisplayName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function AGPFullname(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetFunctionFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetToolNameObject(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function ToolboxLoc(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function ToolFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetFunctionNameN(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GPToolName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetFXNameFromIndex(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function QueryAllDesktopTools(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function GetDispNameByRes(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function CLSFullname_get(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
    Public Function FunctionFullName(ByVal n As Integer) As IName
        Return CType(GetGPName(n), IName)
    End Function
#End Region

End Module
End Namespace 'App
