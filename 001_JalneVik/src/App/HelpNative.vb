Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace App
Module HelpNative

#Region "API constants and declaration"

    ''' <summary>
    ''' The ANSI entry point is used, so path and data strings are marshalled as ANSI. uCommand
    ''' takes one of the HH_ constants declared in this region.
    ''' </summary>
    Private Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer

    Private _helpText As String

    Private _helpState As Integer
    Private Const HH_DISPLAY_TOPIC As Integer = 0
    Private Const HH_SET_WIN_TYPE As Integer = 4
    Private Const HH_GET_WIN_TYPE As Integer = 5
    Private Const HH_GET_WIN_HANDLE As Integer = 6

    ' HTML Help commands
    Private Const HH_DISPLAY_TEXT_POPUP As Integer = 14
    Private Const HH_HELP_CONTEXT As Integer = 15
    Private Const HH_TP_HELP_CONTEXTMENU As Integer = 16
    Private Const HH_TP_HELP_WM_HELP As Integer = 17

#End Region


End Module
End Namespace
