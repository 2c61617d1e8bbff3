' Defines an ArcMap command that opens a log viewer dialog. COM registration adds or removes the
' class GUID under a category key built from a resource string. The constructor takes its
' category, caption, message, tooltip and name from resources. OnCreate keeps the application hook
' and enables the command only when the hook is an ArcMap application. OnClick shows the dialog
' modally, first placing it when a screen-position helper succeeds.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Namespace JalneVik
<ComClass(ETGWViewlog.ClassId, ETGWViewlog.InterfaceId, ETGWViewlog.EventsId), _
 ProgId("ETGeoWizards.ETGWViewlog")> _
Public NotInheritable Class ETGWViewlog
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "ED1CAC19-15D2-4912-9271-5EEC6B6C2396"
    Public Const InterfaceId As String = "6B1BCD13-FEB9-4176-B4B4-D5641C1DE94D"
    Public Const EventsId As String = "1076D69D-2BCE-4c7c-947C-71DC7C96DE9D"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Registration and unregistration format the same resource string with the GUID, so both
        ' reach the same key.
        Dim regKey As String = String.Format(App.ResourceLoader.GetString(1), registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format(App.ResourceLoader.GetString(1), registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Private m_application As IApplication
    Public Sub New()
        MyBase.New()
        'Set the basic properties.  
        MyBase.m_category = App.ResourceLoader.GetString(148)
        MyBase.m_caption = App.ResourceLoader.GetString(1898)
        MyBase.m_message = App.ResourceLoader.GetString(1898)
        MyBase.m_toolTip = App.ResourceLoader.GetString(1898)
        MyBase.m_name = App.ResourceLoader.GetString(1925)

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A null hook leaves m_application unset and the enabled flag at its base value.
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub
    Public Overrides Sub OnClick()

        Dim logViewer As New App.LogForm
        Dim pX As Integer
        Dim pY As Integer
        Dim pOK As Boolean
        If Not logViewer Is Nothing And logViewer.IsDisposed = False Then
            Dim nWidth As Integer = logViewer.Width
            Dim nheight As Integer = logViewer.Height
            ' pX and pY start at 0. The position they hold is applied only when this call returns
            ' True; otherwise the form keeps its own default placement.
            pOK = App.NativeMethods.AddFormInScreen(pX, pY, nWidth, nheight)
            If pOK = True Then
                logViewer.Left = pX
                logViewer.Top = pY
            End If
            logViewer.ShowDialog()
            ' ShowDialog blocks until the form closes, and a form shown modally is not disposed
            ' when it closes, so it is released here.
            logViewer.Dispose()
        End If

    End Sub

End Class
End Namespace
