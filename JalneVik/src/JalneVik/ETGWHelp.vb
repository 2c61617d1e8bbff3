Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
''' <summary>
''' This is a COM-visible command that opens help. The GUIDs and ProgId identify it to COM, so a
''' changed ClassId is registered as a different command.
''' </summary>
<ComClass(ETGWHelp.ClassId, ETGWHelp.InterfaceId, ETGWHelp.EventsId), _
 ProgId("ETGeoWizards.ETGWHelp")> _
Public NotInheritable Class ETGWHelp
	Inherits BaseCommand

#Region "COM GUIDs"
	Public Const ClassId As String = "fa57b444-4fd7-4892-93f8-6d9f08378016"
	Public Const InterfaceId As String = "293941d6-a862-491c-a972-7be410616733"
	Public Const EventsId As String = "34838641-3dde-4861-a12a-dc1f3bb435ec"
#End Region

	Private m_application As IApplication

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
		' The registry key is resource string 1 with the type's GUID inserted. Registration and
		' unregistration must build it the same way so they address the same entry.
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
		m_caption = ResourceLoader.GetString(684)
		m_message = ResourceLoader.GetString(684)
		m_toolTip = ResourceLoader.GetString(684)
		m_name = ResourceLoader.GetString(733)
	End Sub

	Public Overrides Sub OnCreate(hook As Object)
		' If the hook is Nothing, m_application stays unset and m_enabled keeps its base-class
		' value.
		If Not hook Is Nothing Then
			' CType throws if the hook does not implement IApplication, so the check below only
			' separates ArcMap from other IApplication hosts.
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
		' The help call does not use m_application, so it works even if OnCreate got no hook.
		HelpNative.ShowHelp(0, ResourceLoader.GetString(651))
	End Sub


End Class
End Namespace
