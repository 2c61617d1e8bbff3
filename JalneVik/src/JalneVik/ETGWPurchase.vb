Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
''' <summary>
''' This command starts an external launcher with a fixed argument. It is enabled only under ArcMap,
''' and only when the LookupTables size check passes.
''' </summary>
<ComClass(ETGWPurchase.ClassId, ETGWPurchase.InterfaceId, ETGWPurchase.EventsId), _
 ProgId("ETGeoWizards.ETGWPurchase")> _
Public NotInheritable Class ETGWPurchase
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "a2005cb9-f452-472b-9e15-36b052c0fa9c"
    Public Const InterfaceId As String = "e2846bf3-36e0-4b98-a1ea-6f9c9573eadd"
    Public Const EventsId As String = "d0270315-3620-46b4-9de7-c0165c3b10f6"
#End Region

#Region "Private Members"

    Private m_application As IApplication

#End Region

    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(registerType As Type)
        Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(registerType As Type)
        Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
        m_category = ResourceLoader.GetString(148)
        m_caption = ResourceLoader.GetString(1332)
        m_message = ResourceLoader.GetString(1332)
        m_toolTip = ResourceLoader.GetString(1332)
        m_name = ResourceLoader.GetString(1363)
    End Sub

    Public Overrides Sub OnCreate(hook As Object)

        ' LookupTables is initialized here, before its Sizes are read on the next line.
        LookupTables.Initialize()

        ' The weighted sum 2*Sizes(5) + Sizes(2) + Sizes(9) + 2*Sizes(8) must equal 28. If it does
        ' not, the command is disabled and the host check is skipped.
        If Not (2 * LookupTables.Sizes(5) + LookupTables.Sizes(2) + LookupTables.Sizes(9) + 2 * LookupTables.Sizes(8) = 28) Then
            m_enabled = False
            Return
        End If

        ' When the size check passes but the hook is Nothing, m_enabled keeps its base-class
        ' value.
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' The launcher path comes from NativeMethods and the argument from resource 1178. OnClick
        ' does not wait for the process, and an exception from Start is not caught here.
        Dim Proc As New Process()

        Proc.StartInfo.FileName = NativeMethods.GetLauncherPath()

        Proc.StartInfo.Arguments = ResourceLoader.GetString(1178)
        Proc.Start()
    End Sub

End Class
End Namespace
