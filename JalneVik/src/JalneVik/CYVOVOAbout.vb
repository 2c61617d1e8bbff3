' An ArcMap command that shows an About dialog describing the product's licence state. The
' constructor takes the category, caption, message, tooltip and name from ResourceLoader strings.
' The COM register and unregister hooks build a registry key from resource string 1 and the class
' GUID, then add it to or remove it from the MxCommands category. OnCreate runs the LookupTables
' check and the ArcMap test that decide whether the command is enabled. OnClick fills an AboutForm
' according to SharedDefinitions.LimitsDisabled, centers it, shows it modally and disposes it.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports App

Namespace JalneVik
<ComClass(CYVOVOAbout.ClassId, CYVOVOAbout.InterfaceId, CYVOVOAbout.EventsId), ProgId("VelriVan.CYVOVOAbout")> _
Public NotInheritable Class CYVOVOAbout
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "ac658b72-0dbd-43cc-9e19-0a49915cfa83"
    Public Const InterfaceId As String = "20b43b78-9aa5-46b1-81d8-331651e945d5"
    Public Const EventsId As String = "12043a94-3017-4c63-a5f7-4c33491d12fa"
#End Region

#Region "Class Constructor"

    Private m_application As IApplication

    Public Sub New()
        MyBase.m_category = ResourceLoader.GetString(148)
        MyBase.m_caption = ResourceLoader.GetString(307)
        MyBase.m_message = ResourceLoader.GetString(307)
        MyBase.m_toolTip = ResourceLoader.GetString(307)
        MyBase.m_name = ResourceLoader.GetString(346)

    End Sub

	#End Region

    #Region "COM Registration Function"

	<ComRegisterFunction(), ComVisibleAttribute(False)>
	Shared Public Sub RegisterFunction(ByVal registerType As Type)
		LMSReg(registerType)
	End Sub

	<ComVisibleAttribute(False), ComUnregisterFunction()>
	Shared Public Sub UnregisterFunction(ByVal registerType As Type)
		LMSUnReg(registerType)
	End Sub

	Shared Private Sub LMSReg(ByVal registerType As Type)
		' Register and unregister format the key the same way, so unregistering removes exactly
		' the key that registration added.
		Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
		MxCommands.Register(regKey)

	End Sub

	Shared Private Sub LMSUnReg(ByVal registerType As Type)
		Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
		MxCommands.Unregister(regKey)
	End Sub

	#End Region


    Public Overrides Sub OnCreate(ByVal hook As Object)

		LookupTables.Initialize()
		' The weighted sum of these LookupTables sizes must be exactly 28. Otherwise the command
		' is disabled and the hook is never stored, so m_application stays Nothing.
		If (2 * LookupTables.Sizes(5) + LookupTables.Sizes(2) + LookupTables.Sizes(9) + 2 * LookupTables.Sizes(8)) <> 28 Then
			Me.m_enabled = False  'disable command
			Exit Sub
		End If

        ' With a Nothing hook, m_enabled keeps whatever value the base class gives it.
        If Not hook Is Nothing Then
            ' The hook must implement IApplication for this cast to succeed; the ArcMap test only
            ' comes afterwards.
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                Me.m_enabled = True
            Else
                Me.m_enabled = False
            End If
        End If

    End Sub

    Public Overrides Sub OnClick()

        Dim pform As New AboutForm
		Dim tX As Integer
		Dim tY As Integer
		Dim pWidth As Integer
		Dim pHeight As Integer
		Dim MyFormOK As Boolean

		'Checking Version
		Dim VelriVanVersion As String, dummy As String
		Dim VersionThere As Boolean
		Dim countText As String, keyText As String

		VelriVanVersion = String.Empty
		dummy = String.Empty

		If SharedDefinitions.LimitsDisabled Then
			countText = TempPathResolver.ReadValue(ResourceLoader.GetString(64))
			keyText = TempPathResolver.ReadValue(ResourceLoader.GetString(81))
			pform.VersionLabel.Text = pform.VersionLabel.Text & ResourceLoader.GetString(110)
			pform.RegisterInfoLabel.Visible = False
			pform.LicensedLabel.Visible = False
			pform.CompanyLabel.Visible = False
			' A non-numeric stored count is replaced by resource string 137 before CInt on the
			' next line. That resource must therefore parse as an integer, or CInt throws.
			If Not IsNumeric(countText) Then
				countText = ResourceLoader.GetString(137)
			End If
			' The key is computed from two resource strings, the stored key text and the count. A
			' valid key selects resource text 184 for the licence label, and an invalid one
			' selects 257.
			If KeyTable.IsKeyValid(KeyTable.ComputeKey(ResourceLoader.GetString(148), ResourceLoader.GetString(175), keyText, CInt(countText))) Then
				pform.LicenseLabel.Text = ResourceLoader.GetString(184)
			Else
				pform.LicenseLabel.Text = ResourceLoader.GetString(257)
			End If
		Else
			' The labels show whatever the two strings hold after this call, which is empty if the
			' call leaves them untouched, whatever VersionThere is.
			VersionThere = KeyTable.GetVelriVanVersion_New(VelriVanVersion, dummy)
			pform.RegisterInfoLabel.Text = VelriVanVersion
			pform.LicensedLabel.Text = dummy
			pform.LicenseLabel.Text = ResourceLoader.GetString(282)
			pform.RegisterInfoLabel.Visible = True
			pform.LicensedLabel.Visible = True
			pform.CompanyLabel.Visible = True
		End If

        'Place About at the center of ArcMap
        pWidth = pform.Width
        pHeight = pform.Height
		' CenterForm takes the form size and returns coordinates in tX and tY. They are applied
		' only when it returns True; otherwise the form keeps its default position.
		MyFormOK = NativeMethods.CenterForm(tX, tY, pWidth, pHeight)
		If MyFormOK Then
			pform.Left = tX
			pform.Top = tY
		End If

        Dim result As System.Windows.Forms.DialogResult
        result = pform.ShowDialog
        ' WinForms does not dispose a form shown with ShowDialog when it closes, so it is disposed
        ' here explicitly.
        pform.Dispose()

    End Sub

End Class
End Namespace
