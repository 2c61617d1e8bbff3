' Opens help for the extension from a topic string. ShowHelp splits the topic into a help file and
' a page, and resolves the file against the application folder. It then tries four things in
' order: HTML Help for a .chm on Windows NT, the shell's handler for the file, a loose page file
' in the folder, and finally a message box. Every other Friend Sub here passes its handle and
' topic to ShowHelp unchanged. Each call rewrites the module fields _helpText and _helpState.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace App
Module HelpNative

#Region "API constants and declaration"

    ''' <summary>
    ''' Declare defaults to ANSI marshaling, which matches the HtmlHelpA entry point; dwData is
    ''' typed as String, so the page name is passed as text.
    ''' </summary>
    Private Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer

    Private _helpText As String

    ''' <summary>
    ''' Nonzero only when HtmlHelp ran and returned a window; in that case ShowHelp skips the shell
    ''' fallback.
    ''' </summary>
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

    ''' <summary>
    ''' Shows a help topic. The topic is "file.chm::/page.htm", "file.chm>window", a help file, or a
    ''' page of the extension's own help file (the file the tools name, in the assembly's folder). An
    ''' existing help file opens at the page (HTML Help on Windows, the system viewer elsewhere); with
    ''' no help file, a page that lies in the folder opens by itself; otherwise a message names the
    ''' missing file and the topic.
    ''' </summary>
    Friend Sub ShowHelp(ByVal hWnd As Integer, ByVal topic As String)
        Dim folder As String = AppServices.ApplicationInstance.Info.DirectoryPath
        ' Default help file name, used when the topic names no file of its own.
        Dim helpFile As String = ResourceLoader.GetString(127195)
        Dim page As String = If(topic, String.Empty).Trim()
        ' "::" is looked for before ">". So "guide.chm::/tools/buffer.htm" cuts at 9, giving file
        ' "guide.chm" and page "tools/buffer.htm", while "guide.chm>main" cuts at the ">", giving
        ' page "main".
        Dim cut As Integer = page.IndexOf("::", StringComparison.Ordinal)
        If cut < 0 Then cut = page.IndexOf(">"c)
        If cut >= 0 Then
            helpFile = page.Substring(0, cut).Trim()
            ' TrimStart drops every leading ':', '>', '/' and space, so both separator styles
            ' leave a bare page name.
            page = page.Substring(cut).TrimStart(":"c, ">"c, "/"c, " "c)
        ElseIf {".chm", ".pdf", ".hlp"}.Contains(System.IO.Path.GetExtension(page).ToLowerInvariant()) Then
            helpFile = page : page = String.Empty
        End If
        ' Leading slashes are removed because Path.Combine returns a rooted second part unchanged;
        ' a drive-qualified name still replaces the folder.
        helpFile = System.IO.Path.Combine(folder, helpFile.TrimStart("\"c, "/"c))
        _helpText = helpFile & If(page = String.Empty, String.Empty, "::/" & page)
        ' Reset so that a value from an earlier call cannot stop the shell fallback below.
        _helpState = 0
        Try
            If System.IO.File.Exists(helpFile) Then
                If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso helpFile.EndsWith(".chm", StringComparison.OrdinalIgnoreCase) Then
                    ' An empty page is passed as Nothing, so HtmlHelp gets no topic; a zero return
                    ' means no help window opened.
                    _helpState = HtmlHelp(hWnd, helpFile, HH_DISPLAY_TOPIC, If(page = String.Empty, Nothing, page))
                End If
                ' The shell opens the file with its associated viewer, which receives no page.
                If _helpState = 0 Then Process.Start(helpFile)
                Return
            End If
            ' Anchors after '#' are dropped and backslashes become the platform separator, so
            ' "tools\buffer.htm#step2" maps to folder/tools/buffer.htm.
            Dim loosePage As String = System.IO.Path.Combine(folder, page.Split("#"c)(0).Replace("\"c, System.IO.Path.DirectorySeparatorChar))
            If page <> String.Empty AndAlso System.IO.File.Exists(loosePage) Then
                Process.Start(loosePage)
                Return
            End If
        Catch ex As Exception
            ' No viewer for the file here: reported below with the file and topic.
        End Try
        ' Reached when the file is missing, on any exception above, or when the page file is
        ' absent or empty. Control.FromHandle gives Nothing for a handle that is not a WinForms
        ' control, which leaves the box without an owner.
        MessageBox.Show(Control.FromHandle(New IntPtr(hWnd)), "Help file not found: " & helpFile & If(page = String.Empty, String.Empty, vbCrLf & page), DisplayTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>The wizards ask for help under these names too; each is ShowHelp.</summary>
    Friend Sub HtmlHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHtmlHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub OpenHelpTopic(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub WinHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHelpTopic(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowETHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub WinhelpID(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowChmHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowTopic(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ApplicationHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub OpenHtmlHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub HTMLWizHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowWhatsThis(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub WizardHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub GetHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub OpenHTMLBasedHelpDocument(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowContextSensitiveHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHTMLPage(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowLocalizedHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHelpToolForm(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowWordHelp(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHelpContent(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHtmlHelpTopic(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHyperLink(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowChmFromKeyword(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub showArcMapKBArticle(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ExecFileInHlpSys(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub
    Friend Sub ShowHelpDocByFormName(ByVal hWnd As Integer, ByVal topic As String)
        ShowHelp(hWnd, topic)
    End Sub

End Module
End Namespace
