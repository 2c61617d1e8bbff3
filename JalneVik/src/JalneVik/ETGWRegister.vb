' Adds an ArcMap command whose captions, click action and enabled state depend on
' SharedDefinitions.LimitsDisabled and on a LookupTables check. At COM registration,
' RegisterFunction and UnregisterFunction add or remove the class GUID through MxCommands, under a
' key built from resource string 1. OnCreate enables the command only when the table check passes
' and the hook is an ArcMap application. OnClick either releases the usage state or shows
' OpenLogoForm at a position from NativeMethods.SetFormPosition, and it swallows any exception.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik

''' <summary>
''' The ProgId and the three GUID constants below identify this COM class to clients and to the
''' registry.
''' </summary>
<ComClass(ETGWRegister.ClassId, ETGWRegister.InterfaceId, ETGWRegister.EventsId), _
 ProgId("ETGeoWizards.ETGWRegister")> _
Public NotInheritable Class ETGWRegister
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "5d8c6a22-cf8e-42b3-8999-f503102f9a7d"
    Public Const InterfaceId As String = "3143caa1-57d9-4620-9622-20e2c2d0fe6e"
    Public Const EventsId As String = "a5acdabb-b7c9-4ee2-a867-5dcee4d25d27"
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

    ''' <summary>
    ''' Resource string 1 is used as a format pattern, with the type's GUID as its argument;
    ''' unregistration builds the same key, so both calls reach the same entry.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(registerType As Type)
        Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(registerType As Type)
        Dim regKey As String = String.Format(ResourceLoader.GetString(1), registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' LimitsDisabled picks the text set: either text 1449 for caption, message and tooltip, or
    ''' caption 1480 with description 1497 for message and tooltip. Category and m_name are the same
    ''' in both cases.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_category = ResourceLoader.GetString(148)
        If SharedDefinitions.LimitsDisabled Then
            m_caption = ResourceLoader.GetString(1449)
            m_message = ResourceLoader.GetString(1449)
            m_toolTip = ResourceLoader.GetString(1449)
        Else
            m_caption = ResourceLoader.GetString(1480)
            m_message = ResourceLoader.GetString(1497)
            m_toolTip = ResourceLoader.GetString(1497)
        End If
        m_name = ResourceLoader.GetString(1558)

    End Sub

    Public Overrides Sub OnCreate(hook As Object)

        ' Tables are initialized before Sizes is read. The command stays disabled unless
        ' 2×Sizes(5) + Sizes(2) + Sizes(9) + 2×Sizes(8) equals 28, and then the hook is never
        ' looked at.
        LookupTables.Initialize()

        If Not (2 * LookupTables.Sizes(5) + LookupTables.Sizes(2) + LookupTables.Sizes(9) + 2 * LookupTables.Sizes(8) = 28) Then
            m_enabled = False
            Return
        End If

        ' With a Nothing hook, m_enabled keeps whatever value the base class gave it.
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

        ' Any exception from either branch is swallowed, so a failed click shows no message.
        Try

            Dim sPin As String = String.Empty
            Dim sMessage As String = String.Empty

            ' With LimitsDisabled, text 1388 is shown only when ReleaseLicense returns True; when
            ' _usageState is Nothing, the click does nothing.
            If SharedDefinitions.LimitsDisabled Then
                If Not (SharedDefinitions._usageState Is Nothing) Then
                    If SharedDefinitions._usageState.ReleaseLicense() Then
                        MsgBox(ResourceLoader.GetString(1388))
                    End If
                End If
            Else
                Dim FrmActivate As New OpenLogoForm
                Dim ii, iWidth As Integer
                Dim jj, iHeight As Integer
                Dim bCheck As Boolean
                iWidth = FrmActivate.Width
                iHeight = FrmActivate.Height
                ' ii and jj start at 0 and are passed with the form size; the form is moved to
                ' them only when SetFormPosition returns True, and otherwise it opens at its
                ' default position.
                bCheck = NativeMethods.SetFormPosition(ii, jj, iWidth, iHeight)
                If bCheck Then
                    FrmActivate.Left = ii
                    FrmActivate.Top = jj
                End If
                FrmActivate.ShowDialog()
                ' A form shown with ShowDialog is hidden, not disposed, when closed, so it is
                ' disposed here explicitly.
                FrmActivate.Dispose()
            End If

        Catch

        End Try

    End Sub

End Class
End Namespace
