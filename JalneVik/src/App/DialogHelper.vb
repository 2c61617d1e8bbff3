Imports System.IO

Namespace App
''' <summary>
''' Reports what a run does. Every call writes its message to the log file (LogPath); a call with the
''' flag True is a titled entry with the time (start, done, failed), one with False an untitled line or,
''' with a title, a message for the user. In a running application (a message loop on this thread) a
''' titled entry also shows in the run's progress window, a message with a title opens a message box,
''' and an untitled line (the closing line of a run) closes the progress window. With no message loop
''' (a script, a tool run from the command line, a test) the log is all.
''' </summary>
Module DialogHelper

    ''' <summary>
    ''' The one progress window shared by every call. It is Nothing before the first titled entry
    ''' and again after a closing call. If the user closed it, it is disposed but not Nothing, and
    ''' ShowProgressLine builds a new one on the next titled entry.
    ''' </summary>
    Private m_Progress As Form
    ''' <summary>
    ''' The read-only text box that fills m_Progress. It is created and replaced together with the
    ''' window, so lines always go to the window that is currently shown.
    ''' </summary>
    Private m_ProgressText As TextBox

    ''' <summary>The log file: DisplayTitle.log in the temporary folder.</summary>
    Friend ReadOnly Property LogPath As String
        Get
            ' The path is built again on each call, and every entry appends to this one file.
            ' File.AppendAllText creates the file when it is missing, and the log grows across
            ' runs.
            Return Path.Combine(TempPathResolver.GetTempPath(), SharedDefinitions.DisplayTitle & ".log")
        End Get
    End Property

    ''' <summary>
    ''' Writes message to the log (see the module) and shows it where a UI runs. True when the log
    ''' line was written.
    ''' </summary>
    Public Function ShowMessage(ByVal message As String, ByVal title As String, ByVal titled As Boolean) As Boolean
        ' The title becomes a prefix: message "Done" with title "Buffer" gives "Buffer: Done".
        ' With an empty or Nothing title the line is just the message. The message box below gets
        ' message and title separately, not this line.
        Dim line As String = If(String.IsNullOrEmpty(title), "", title & ": ") & message
        ' Only titled entries get the time stamp, with two spaces between the stamp and the text.
        ' An untitled line such as the closing line of a run is logged bare.
        If titled Then line = Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & line
        ' This stays False when the append fails, so the result reports the log alone and never
        ' what was shown.
        Dim written As Boolean = False
        ' Only IO and access errors are swallowed here, and the call then goes on to show the
        ' message anyway. Any other exception from the append reaches the caller before anything
        ' is shown.
        Try
            File.AppendAllText(LogPath, line & Environment.NewLine)
            written = True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
        End Try
        ' The closing call closes an open progress window even where Mono no longer reports the
        ' message loop, as it does after a modal message box.
        If Not titled AndAlso String.IsNullOrEmpty(title) Then
            ' The window is closed and the field cleared, so the next titled entry opens a fresh
            ' window. This branch runs whether or not a message loop exists, because the check is
            ' skipped on purpose.
            If m_Progress IsNot Nothing Then m_Progress.Close()
            m_Progress = Nothing
        ElseIf Application.MessageLoop Then
            If titled Then
                ' A titled entry goes to the progress window with its time stamp and title, the
                ' same text the log got.
                ShowProgressLine(line, title)
            Else
                ' This is an untitled entry that has a title: the message shows in a modal box
                ' that blocks this thread until the user closes it. The log line is already
                ' written before the box opens, so the log has it even if the box is never
                ' dismissed.
                MessageBox.Show(message, title)
            End If
        End If
        ' True only when the log append succeeded. A caller can't tell from this whether a window
        ' or a box appeared.
        Return written
    End Function

    ''' <summary>
    ''' Adds a line to the non-modal progress window, opening it first when none is open.
    ''' </summary>
    Private Sub ShowProgressLine(ByVal line As String, ByVal title As String)
        ' The IsDisposed check covers a window the user closed with its close box. Closing a form
        ' opened with Show disposes it, and writing to it again would fail.
        If m_Progress Is Nothing OrElse m_Progress.IsDisposed Then
            m_ProgressText = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
            ' The window is a small sizable tool window kept off the taskbar. Its fixed 480 by 240
            ' size is only the starting size, since the user can resize it.
            m_Progress = New Form With {.Width = 480, .Height = 240, .ShowInTaskbar = False, .FormBorderStyle = FormBorderStyle.SizableToolWindow}
            m_Progress.Controls.Add(m_ProgressText)
            ' Show, not ShowDialog, returns at once, so the run keeps working while the window
            ' stays open.
            m_Progress.Show()
        End If
        ' The caption follows the latest entry's title, so the window names the step now running.
        m_Progress.Text = title
        m_ProgressText.AppendText(line & Environment.NewLine)
        ' Refresh paints the window immediately. During a long job the thread may not return to
        ' the message loop, and without this the new line could stay unpainted.
        m_Progress.Refresh()
    End Sub

    ' The files call ShowMessage by many names; each name below calls it.
    Public Function Add2Application(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        ' Each wrapper below passes m, t and f to ShowMessage in that order and returns its result
        ' unchanged. A change to ShowMessage therefore changes every one of them at once.
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddGenMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddHistoryNote(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function addLabelText(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddLogMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function addMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddMessageEn(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function addMsg(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddReplacementByName(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddReportAction(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' No array is involved. Like every wrapper, this appends the text to the log file and may show
    ''' it.
    ''' </summary>
    Public Function AddToArray(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' No database is touched; the log file at LogPath is the only store written.
    ''' </summary>
    Public Function AddToHistoryDB(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddToLogMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AddToScriptbar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function AppendStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function BeginnigTheLogFiles(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function Call_Data_Tools(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' No control's state changes here. The only UI this can touch is the progress window or a
    ''' message box.
    ''' </summary>
    Public Function ChangeControlState(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function CheckFile(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function checkInFeatureClass(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function claUMsgsAndStats(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function CLSUIToolInfo_AddProcess_set(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function CommitLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function DisplayMsg(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function DoFilingForGPOperations(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' With f False and a title, this opens a modal box where a message loop runs, and returns only
    ''' after the user closes it.
    ''' </summary>
    Public Function ET_FehlerMeldung_ein(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ETBeatTheClock(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function etFWA(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ETSetAddOns(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ExecuteFunctionMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function FlashText(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function FormatMessagebox(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function gbGP_Console_WriteLine(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' This returns the log-write flag, not a coordinate: True means the line reached the log file.
    ''' </summary>
    Public Function getXValue(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function gf_PopMessagebox(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function HandleTempLayer(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' Nothing is hidden unless f is False and t is empty. That makes it a closing call, which
    ''' closes the progress window.
    ''' </summary>
    Public Function HideToolWindows(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function LogAction(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function LogMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function LogToolEvent(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function LogToolInit(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function MarkTransaction(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function MsgAltFormFieldValues(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function MSGSave2Map(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function mShowWizardHelp(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function NotifyBox(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function PostOperationUsages(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function printstring(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' With f True the entry opens the progress window if needed and adds a line to it. The window
    ''' has no bar or percentage, only text.
    ''' </summary>
    Public Function ProgressorDialog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ProgressUpdate(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function RaiseString(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ReportError(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ReportStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function RunEditStep(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' No setting is stored. The pair becomes the log line "t: m", time-stamped when f is True.
    ''' </summary>
    Public Function SaveSetting(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SendETMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SendETransformerMsgs(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetConfigValue(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function setDisplayMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function setEntry(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetEnvironmentSetting(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetEventHandler(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetGeoprocessStatusBar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetGeoProcLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' No INI file is written; the only file this touches is LogPath.
    ''' </summary>
    Public Function setINIFileString(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetLastStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetMessages(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetMethodOption(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetOperationStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetParam(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' m is text, not a number. A value passed here is logged and shown as that text.
    ''' </summary>
    Public Function SetProgress(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetProgressLabel(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetProgressor(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetProgressorLabel(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetResult(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetStatusBar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetStatusDisplay(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetStatusText(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetText(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetTextShow(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetTextToStatusbar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetUserReturnString(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetValue(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function SetWindowPos(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowCreateLoadLayer(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowError(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        ' The box has no error icon or styling. With f False and a title it is a plain
        ' MessageBox.Show(m, t); with f True it is a progress line.
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowInfo(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowMessageWithLink(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowMsg(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowMsgBox(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        ' A box opens only for f False, a non-empty title and a running message loop. With an
        ' empty title the call is a closing call and shows nothing.
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowMyMessageBox(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' Repeats aren't suppressed: ShowMessage keeps no record of earlier messages, so each call
    ''' logs and shows again.
    ''' </summary>
    Public Function ShowOnce(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowOperationMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowProcessMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowProgress(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function showStatusMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowStepProgressBar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowTip(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowToolStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowUserMessages(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' Nothing here waits. The progress window is non-modal, so the caller goes on at once.
    ''' </summary>
    Public Function ShowWaitDialog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowWaitForm(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ShowWaitMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function StdStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function StringWarning(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateChain(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateLayer(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateMessages(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' An untitled call with f False is a closing call: it closes the progress window instead of
    ''' adding to it.
    ''' </summary>
    Public Function UpdateProgress(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateProgressBar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function updateProgWind(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function UpdateWaitOperatorStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function ValidateShowWindow(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' The result tells only whether the log file accepted the line; no other path is checked.
    ''' </summary>
    Public Function ValidateWriteAccess(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteAppLogMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function writeAppxmlDoctask(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteETLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteFeedback(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteInfoEntry(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function writeInWindow(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' This text goes to the same shared log file as every other entry, with the same format.
    ''' </summary>
    Public Function WriteLicenseLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteLogEntry(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteLogFile(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function writelogx(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteMessageInLogFile(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteMsg(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteOutput(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteSetting(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteStatusBar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteStatusMessage(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteTextLogFileAppend(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteTextToCatalogInfo(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteToELF(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' There is no separate error log; errors and status lines share LogPath, in call order.
    ''' </summary>
    Public Function WriteToErrorLogS(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteToLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteToLogFile(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function writeToProgressFile(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteToStatus(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteToStatusBar(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteUpperLine(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteUsageEvent(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    Public Function WriteWizardLog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' The result is not a dialog result: True means the log line was written, whatever the user
    ''' clicked in a box.
    ''' </summary>
    Public Function xReturnErrorDialog(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function
    ''' <summary>
    ''' With f False and an empty t, this closes the progress window and shows m nowhere but the
    ''' log.
    ''' </summary>
    Public Function xShow(ByVal m As String, ByVal t As String, ByVal f As Boolean) As Boolean
        Return ShowMessage(m, t, f)
    End Function

End Module
End Namespace
