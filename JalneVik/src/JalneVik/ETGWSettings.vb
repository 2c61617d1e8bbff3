Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports App

Namespace JalneVik
''' <summary>
''' This command opens the settings form. It has no LookupTables check, so only the host type
''' decides whether it is enabled.
''' </summary>
<ComClass(ETGWSettings.ClassId, ETGWSettings.InterfaceId, ETGWSettings.EventsId), _
 ProgId("ETGeoWizards.ETGWSettings")> _
Public NotInheritable Class ETGWSettings
	Inherits BaseCommand

#Region "COM GUIDs"
	Public Const ClassId As String = "365D7217-8802-4bdf-985A-59EDF76295AE"
	Public Const InterfaceId As String = "FAA48E7D-1560-41ea-B61A-A838916A91C2"
	Public Const EventsId As String = "BF28E768-37A1-4aeb-8BE2-2763EDA82868"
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

		m_category = ResourceLoader.GetString(148)	' localizable text 
		m_caption = ResourceLoader.GetString(1696)	' localizable text 
		m_message = ResourceLoader.GetString(1713)	' localizable text description  
		m_toolTip = ResourceLoader.GetString(1713)	' localizable text 
		m_name = ResourceLoader.GetString(1758)	'unique id, non-localizable 
	End Sub

	Public Overrides Sub OnCreate(hook As Object)
		' If the hook is Nothing, m_enabled keeps its base-class value.
		If Not hook Is Nothing Then
			' DirectCast throws if the hook does not implement IApplication. The type test below
			' then enables the command only in ArcMap.
			m_application = DirectCast(hook, IApplication)

			'Disable if it is not ArcMap
			If TypeOf hook Is IMxApplication Then
				m_enabled = True
			Else
				m_enabled = False
			End If
		End If
	End Sub

	Public Overrides Sub OnClick()

		Dim frmSettings As ResultForm = New ResultForm()

		Dim bCheck As Boolean
		Dim iWidth As Integer
		Dim iHeight As Integer
		Dim ii As Integer
		Dim jj As Integer

		If (frmSettings Is Nothing) Or frmSettings.IsDisposed Then
			Exit Sub
		End If

		iWidth = frmSettings.Width
		iHeight = frmSettings.Height
		' SetFormPosition receives the form's current size. ii and jj are used only when it
		' returns True; otherwise the form keeps its default position.
		bCheck = NativeMethods.SetFormPosition(ii, jj, iWidth, iHeight)
		If bCheck Then
			frmSettings.Left = ii
			frmSettings.Top = jj
		End If
		' ShowDialog keeps this click modal until the settings form closes.
		Call frmSettings.ShowDialog()
		frmSettings.Dispose()

	End Sub

End Class
End Namespace
