Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports App

Namespace JalneVik
''' <summary>
''' This toolbar holds two commands with a separator between them. Like the menu, it is registered
''' as a command bar.
''' </summary>
<ComClass(ETGWToolbar.ClassId, ETGWToolbar.InterfaceId, ETGWToolbar.EventsId), _
 ProgId("ETGeoWizards.ETGWToolbar")> _
Public NotInheritable Class ETGWToolbar
    Inherits BaseToolbar

#Region "COM GUIDs"
    Public Const ClassId As String = "8d95e2b8-46cc-46a5-91a1-e877cd1535e0"
    Public Const InterfaceId As String = "4f008282-ee7d-4cea-bf5e-633f5ead698d"
    Public Const EventsId As String = "a48a5700-a3b9-4bb4-9fe2-a504d3393434"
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
        ' This uses MxCommandBars, not MxCommands, because a toolbar is a command bar.
        MxCommandBars.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(registerType As Type)
        Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub



    Public Sub New()
        MyBase.New()

        ' Items are named by resource strings and appear on the toolbar in the order they are
        ' added.
        Call Me.AddItem(ResourceLoader.GetString(1806))

        'group subsequent items
        Me.BeginGroup()
        Call Me.AddItem(ResourceLoader.GetString(1855))
    End Sub

    ''' <summary>
    ''' The caption (e.g. show in menus)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Caption() As String
        Get
            ' The caption reuses resource 148, the string every command uses as its category, so
            ' editing that resource changes both.
            Return ResourceLoader.GetString(148)
        End Get
    End Property


    Public Overrides ReadOnly Property Name() As String
        Get
            ' Name comes from its own resource, 1783, separate from the caption.
            Return ResourceLoader.GetString(1783)
        End Get
    End Property
End Class
End Namespace
