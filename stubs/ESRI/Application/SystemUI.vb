' Stand-in for the host's ESRI.ArcGIS.SystemUI: the command and tool-control interfaces a host calls.
Namespace ESRI.ArcGIS.SystemUI

    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
    End Enum

    ''' <summary>A command: the host creates it, calls OnCreate with itself, then OnClick.</summary>
    Public Interface ICommand
        ReadOnly Property Enabled As Boolean
        ReadOnly Property Name As String
        ReadOnly Property Caption As String
        ReadOnly Property Tooltip As String
        ReadOnly Property Message As String
        ReadOnly Property Category As String
        ReadOnly Property Bitmap As System.Drawing.Bitmap
        Sub OnCreate(hook As Object)
        Sub OnClick()
    End Interface

    ''' <summary>Told when a tool control's work is complete.</summary>
    Public Interface ICompletionNotify
        Sub SetComplete()
    End Interface

    ''' <summary>A command that puts a window of its own on a command bar.</summary>
    Public Interface IToolControl
        ReadOnly Property hWnd As Integer
        Function OnDrop(barType As esriCmdBarType) As Boolean
        Sub OnFocus(complete As ICompletionNotify)
    End Interface

End Namespace
