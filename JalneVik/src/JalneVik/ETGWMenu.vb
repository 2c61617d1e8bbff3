Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports App

Namespace JalneVik
''' <summary>
''' This menu lists the add-in's commands by identifiers stored as resource strings. It is
''' registered as a command bar, not as a command.
''' </summary>
<ComClass(ETGWMenu.ClassId, ETGWMenu.InterfaceId, ETGWMenu.EventsId), _
 ProgId("ETGeoWizards.ETGWMenu")> _
Public NotInheritable Class ETGWMenu
	Inherits BaseMenu

#Region "COM GUIDs"
	Public Const ClassId As String = "560ded33-ec28-4c41-8f4a-28d30d2e789d"
	Public Const InterfaceId As String = "88289926-f52f-4128-902b-dc686257953f"
	Public Const EventsId As String = "cc6f12a6-cbba-4800-b93a-30cea5d34b71"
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
		' Menus and toolbars go through MxCommandBars. The individual commands use MxCommands
		' instead.
		MxCommandBars.Register(regKey)
	End Sub

	Private Shared Sub ArcGISCategoryUnregistration(registerType As Type)
		Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
		MxCommandBars.Unregister(regKey)
	End Sub

	''' <summary>
	''' Items appear in the order they are added. Each BeginGroup puts a separator before the next
	''' item added.
	''' </summary>
	Public Sub New()
		'add one item
		Me.AddItem(ResourceLoader.GetString(776))

		Me.AddItem(ResourceLoader.GetString(819))

		Me.AddItem(ResourceLoader.GetString(870))


		'group subsequent items
		Me.BeginGroup()

		Me.AddItem(ResourceLoader.GetString(919))
		Me.BeginGroup()
		Me.AddItem(ResourceLoader.GetString(964))

		Me.AddItem(ResourceLoader.GetString(1013))
		' The item from resource 1064 is left out when limits are disabled. The flag is read once,
		' when the menu is constructed.
		If Not SharedDefinitions.LimitsDisabled Then
			Me.AddItem(ResourceLoader.GetString(1064))
		End If
		Me.BeginGroup()
		Me.AddItem(ResourceLoader.GetString(1115))
	End Sub

	''' <summary>
	''' The caption (e.g. show in menus)
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Caption As String
		Get
			' Caption and Name both come from resources and are read on every access.
			Return ResourceLoader.GetString(750)
		End Get
	End Property

	Public Overrides ReadOnly Property Name As String
		Get
			Return ResourceLoader.GetString(759)
		End Get
	End Property
End Class
End Namespace
