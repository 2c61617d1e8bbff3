' An ArcMap toolbar control that embeds a panel window through IToolControl instead of acting on a
' click. OnCreate stores the hook locally and in AppContext.MxApplication. It sets m_enabled by
' the same licence rule as the wizard command, but the overridden Enabled property always returns
' True. ArcMap reads hWnd to host the control: it calls NativeMethods.CheckButtons, applies a
' LookupTables offsets check, and returns the handle of AppContext.GeoWizardCommand's EtgwPanel.
' OnDrop accepts toolbars only, and OnClick and OnFocus do nothing.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
<ComClass(CYVOVOCommand.ClassId, CYVOVOCommand.InterfaceId, CYVOVOCommand.EventsId), ProgId("VelriVan.CYVOVOCommand")> _
Public NotInheritable Class CYVOVOCommand
    Inherits BaseCommand
    Implements IToolControl

#Region "COM GUIDs"
    Public Const ClassId As String = "2258066f-27c7-4cc4-8ffc-d321a661dc6a"
    Public Const InterfaceId As String = "b3e4613e-87e5-4606-9824-8af44a15f8be"
    Public Const EventsId As String = "eb7e279d-f3ea-4d3e-830c-25858c3731c2"
#End Region

#Region "Class Constructor"

    Private m_application As IApplication

    Public Sub New()

        System.Windows.Forms.Application.DoEvents()

        MyBase.m_category = ResourceLoader.GetString(148)  'localizable text 
        MyBase.m_caption = ResourceLoader.GetString(148)    'localizable text 
        MyBase.m_message = ResourceLoader.GetString(536) 'localizable text 
        MyBase.m_toolTip = ResourceLoader.GetString(536) 'localizable text
        ' The name comes from resource 628, and the caption reuses the category string 148.
        MyBase.m_name = ResourceLoader.GetString(628) 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    End Sub
#End Region

#Region "COM Registration Function"
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Shared Sub RegisterFunction(ByVal registerType As Type)

        LMSReg(registerType)


    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Shared Sub UnregisterFunction(ByVal registerType As Type)
        LMSUnReg(registerType)
		
    End Sub

    Shared Private Sub LMSReg(ByVal registerType As Type)
		Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
		MxCommands.Register(regKey)

    End Sub

    Shared Private Sub LMSUnReg(ByVal registerType As Type)
		Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
		MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' With a Nothing hook, neither m_application nor AppContext.MxApplication is assigned.
        If hook Is Nothing Then Exit Sub
        m_application = CType(hook, IApplication)
        AppContext.MxApplication = CType(hook, IMxApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then

            Dim pResult As Boolean
            Dim idsLicence As String
            pResult = False
            ' An empty licence defers to IsPersonalOrNonSDELicence; any non-empty licence enables
            ' the command directly.
            idsLicence = TempPathResolver.GetLicence()
            If (idsLicence = String.Empty) Then
                pResult = TempPathResolver.IsPersonalOrNonSDELicence()
                If (pResult = True) Then
                    MyBase.m_enabled = True
                Else
                    MyBase.m_enabled = False
                End If
            Else
                MyBase.m_enabled = True
            End If

        Else
            MyBase.m_enabled = False
        End If

	End Sub

    ''' <summary>
    ''' ArcMap reads this handle to place the control's window inside the toolbar.
    ''' </summary>
    Public ReadOnly Property hWnd() As Integer Implements IToolControl.hWnd
        Get

            NativeMethods.CheckButtons()

            Dim pFormHwnd As Integer
            Dim pHandle As System.IntPtr

            ' Exit Property here leaves hWnd at the Integer default of 0, so unless this weighted
            ' offsets sum is exactly 10 no window is handed to ArcMap. For example, offsets of 2,
            ' 3 and 3 at indices 5, 2 and 9 give 2*2+3+3 = 10, and the handle is returned.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                Exit Property
            End If

            ' Reading Handle makes WinForms create the form's window if it does not exist yet,
            ' which must happen before the panel's handle is taken.
            pHandle = AppContext.GeoWizardCommand.Handle
            pFormHwnd = pHandle.ToInt32()
            ' The returned handle belongs to EtgwPanel, not to the GeoWizardCommand form itself.
            pHandle = AppContext.GeoWizardCommand.EtgwPanel.Handle
            hWnd = pHandle.ToInt32()
        End Get
    End Property

	Friend Function OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean _
		Implements IToolControl.OnDrop
		'Called when the tool is dropped.

		'if barType is esriCmdBarTypeToolbar (0), the tool is dropped on a toolbar and it should be enabled
		'if barType is esriCmdBarTypeMenu (1), the tool will be added to a popup menu and it should be disabled

		If (barType = esriCmdBarType.esriCmdBarTypeToolbar) Then
			' OnDrop is False, the Boolean default, for every other bar type, so ArcMap will not
			' place the control on a menu.
			OnDrop = True
		End If

	End Function

	Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements IToolControl.OnFocus
		'Called when the tool is activated.

	End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' This overrides the base property, so ArcMap sees the control as enabled regardless
            ' of the m_enabled value set in OnCreate.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' A click does nothing, because all interaction happens through the panel window returned by
    ''' hWnd.
    ''' </summary>
    Public Overrides Sub OnClick()


    End Sub


End Class
End Namespace
