' Adds an ArcMap command that opens one of two modal forms: ServerTestForm when
' SharedDefinitions.LimitsDisabled is set, MailSaveForm otherwise. COM registration adds or
' removes the class GUID through MxCommands, under the key formatted from resource string 1. The
' constructor picks captions by the same flag. OnCreate disables the command unless the
' LookupTables sum equals 28 and the hook is an ArcMap application.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
<ComClass(ETGWRequest.ClassId, ETGWRequest.InterfaceId, ETGWRequest.EventsId), _
 ProgId("ETGeoWizards.ETGWRequest")> _
Public NotInheritable Class ETGWRequest
	Inherits BaseCommand

#Region "COM GUIDs"
	Public Const ClassId As String = "207b9e81-3f1a-4238-a7f2-d044055b3a01"
	Public Const InterfaceId As String = "c5d70a1b-0f2e-4872-b028-221598669327"
	Public Const EventsId As String = "ae24b87b-410c-4729-acdc-7c36d2a6fe42"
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

	''' <summary>
	''' Caption, message and tooltip are identical within each branch: text 1583 when LimitsDisabled
	''' is set, text 1634 otherwise.
	''' </summary>
	Public Sub New()
		MyBase.New()
		m_category = ResourceLoader.GetString(148)
		If SharedDefinitions.LimitsDisabled Then
			m_caption = ResourceLoader.GetString(1583)
			m_message = ResourceLoader.GetString(1583)
			m_toolTip = ResourceLoader.GetString(1583)
		Else
			m_caption = ResourceLoader.GetString(1634)
			m_message = ResourceLoader.GetString(1634)
			m_toolTip = ResourceLoader.GetString(1634)
		End If
		m_name = ResourceLoader.GetString(1673)

	End Sub

	Public Overrides Sub OnCreate(hook As Object)

		' Initialize must run before Sizes is read. If 2×Sizes(5) + Sizes(2) + Sizes(9) +
		' 2×Sizes(8) is not 28, the command is disabled and the hook is ignored.
		LookupTables.Initialize()

		If Not (2 * LookupTables.Sizes(5) + LookupTables.Sizes(2) + LookupTables.Sizes(9) + 2 * LookupTables.Sizes(8) = 28) Then
			m_enabled = False
			Return
		End If

		' With a Nothing hook, m_enabled keeps the base class value.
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
		Dim sPin As String = String.Empty
		Dim sMessage As String = String.Empty

		' An exception while creating or showing either form is swallowed, so the click fails
		' without a message.
		Try


			If SharedDefinitions.LimitsDisabled Then
				Dim frm As New ServerTestForm
				' A Manual start position makes the form open at its Location property instead of
				' a computed one.
				frm.StartPosition = FormStartPosition.Manual

				frm.ShowDialog()
				frm.Dispose()
			Else
				Dim FormRequestActivator As New MailSaveForm

				Dim ii, iWidth As Integer
				Dim jj, iHeight As Integer
				Dim bCheck As Boolean
				iWidth = FormRequestActivator.Width
				iHeight = FormRequestActivator.Height
				' The form is moved to ii and jj only when SetFormPosition returns True; otherwise
				' it keeps its default position.
				bCheck = NativeMethods.SetFormPosition(ii, jj, iWidth, iHeight)
				If bCheck Then
					FormRequestActivator.Left = ii
					FormRequestActivator.Top = jj
				End If
				FormRequestActivator.ShowDialog()
				' ShowDialog only hides the form on close, so it is disposed explicitly.
				FormRequestActivator.Dispose()
			End If
		Catch

		End Try
	End Sub


End Class
End Namespace
