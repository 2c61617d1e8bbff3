' An ArcMap command that opens a modal WizardForm. The constructor sets the display strings and
' the small bitmap. Registration uses the same MxCommands key scheme as the other commands.
' OnCreate runs the LookupTables check, stores the hook both locally and in
' AppContext.MxApplication for other code to read, and enables the command only inside ArcMap when
' a licence condition holds. OnClick refuses to run during an edit session and shows any
' exception's description in a message box.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports App

Namespace JalneVik
<ComClass(CYVOVOAlternative.ClassId, CYVOVOAlternative.InterfaceId, CYVOVOAlternative.EventsId), ProgId("VelriVan101.CYVOVOAlternative")> _
Public NotInheritable Class CYVOVOAlternative
	Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "9f5c3fb7-9516-46eb-b470-1c8f5f2efc31"
    Public Const InterfaceId As String = "b08562a2-6ba8-4075-9a83-7604af2ca88a"
    Public Const EventsId As String = "9f4ad5ef-cbcb-43fc-b666-43ad45a89948"
#End Region

#Region "Class Constructor"

    Private m_application As IApplication
    Public Sub New()

        ' Pending window messages are processed before the base-class fields are filled.
        System.Windows.Forms.Application.DoEvents()

        MyBase.m_category = ResourceLoader.GetString(148) 'localizable text
        MyBase.m_caption = ResourceLoader.GetString(495)
        MyBase.m_message = ResourceLoader.GetString(536) 'localizable text 
        MyBase.m_toolTip = ResourceLoader.GetString(536) 'localizable text
        MyBase.m_name = ResourceLoader.GetString(597) 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")
        ' Unlike the About and toolbar commands, this one supplies an icon.
        MyBase.m_bitmap = ImageResources.cyvovo_small

    End Sub

#End Region

#Region "COM Registration Function"
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Shared Sub RegisterFunction(ByVal registerType As Type)

        ' Required for ArcGIS Component Category Registrar support
        LMSReg(registerType)


    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Shared Sub UnregisterFunction(ByVal registerType As Type)

        ' Required for ArcGIS Component Category Registrar support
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

		LookupTables.Initialize()
		' The command is disabled, and the hook is not stored, unless this weighted sum of
		' LookupTables sizes is exactly 28.
		If (2 * LookupTables.Sizes(5) + LookupTables.Sizes(2) + LookupTables.Sizes(9) + 2 * LookupTables.Sizes(8)) <> 28 Then
			MyBase.m_enabled = False  'disable command
			Exit Sub
		End If 

        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            ' AppContext.MxApplication is shared state that other code reads. It is assigned here,
            ' before the ArcMap test, so every non-Nothing hook that passes the casts is stored.
            AppContext.MxApplication = CType(hook, IMxApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then

                Dim pResult As Boolean
                Dim idsLicence As String
                pResult = False
                idsLicence = TempPathResolver.GetLicence()
                ' An empty licence string falls back to IsPersonalOrNonSDELicence, whose result
                ' alone decides enablement. Any non-empty licence enables the command without
                ' further checks.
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
        End If

    End Sub


    Public Overrides Sub OnClick()

        Try

			Dim pEditor As ESRI.ArcGIS.Editor.IEditor = NativeMethods.GetEditor() 'Get the editor

			' Only the esriStateEditing state blocks the wizard; other edit states let it open.
			' The message uses resource text 365.
			If pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
				MsgBox(ResourceLoader.GetString(365))
				Exit Sub 
			End If

			' Using disposes the wizard once ShowDialog returns, including when an exception
			' leaves the block.
			Using frmWizard As New WizardForm

            If Not frmWizard Is Nothing And Not frmWizard.Disposing Then
                frmWizard.ShowDialog()
            End If

			End Using

        Catch ex As Exception
            ' Inside a Catch, VB sets Err from the caught exception, so Err.Description is that
            ' exception's message, followed by resource text 444.
            MsgBox(Err.Description & ResourceLoader.GetString(444), MsgBoxStyle.OkOnly, Nothing)
        End Try

    End Sub

End Class
End Namespace
