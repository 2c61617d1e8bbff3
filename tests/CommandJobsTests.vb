Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' The start's buttons and the commands behind them (also behind WizardForm's Settings and Log buttons),
''' and the start's `tool` fill of a TIN layer parameter.
''' </summary>
Public Class CommandJobsTests

    ''' <summary>The Purchase button's launcher is missing: its exception becomes a message, and the window stays.</summary>
    <Fact>
    Public Sub AThrowingCommandsButtonShowsAMessageAndTheStartKeepsRunning()
        Dim shown As New List(Of String)
        Dim win = ArcMap.Program.MainWindow({})
        win.Show()
        Dim purchase = win.Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)().Single(Function(b) b.Text = New JalneVik.ETGWPurchase().Caption)
        ' No launcher on the path: the command's Process.Start throws, whatever this machine has installed.
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", JobData.NewFolder("nolauncher"))
        Try
            WhileModal(Sub(f)
                           shown.Add(f.Text)
                           f.Close()
                       End Sub, Sub() purchase.PerformClick())
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
        Assert.True(win.Visible)
        ' Hidden, not disposed: the embedded panel is the extension's one (AppContext.GeoWizardCommand), which later tests embed again.
        win.Hide()
        Assert.Equal({New JalneVik.ETGWPurchase().Caption}, shown)
    End Sub

    ''' <summary>Settings: the close-main box ticked and OK is read back (from the saved file) by the next open.</summary>
    <Fact>
    Public Sub SettingsOkKeepsTheCloseMainBoxForTheNextOpen()
        Dim before As Boolean = SettingsAccessor.Settings.closeMainDialog
        Dim reopened As Boolean? = Nothing
        Try
            For Each tick In {True, False}
                WhileModal(Sub(f)
                               Dim form = CType(f, ResultForm)
                               form.CloseMainCheckBox.Checked = tick
                               form.OkButton.PerformClick()
                           End Sub, Sub() Call New JalneVik.ETGWSettings().OnClick())
                SettingsAccessor.Settings.Reload()
                WhileModal(Sub(f)
                               reopened = CType(f, ResultForm).CloseMainCheckBox.Checked
                               CType(f, ResultForm).CancelButton.PerformClick()
                           End Sub, Sub() Call New JalneVik.ETGWSettings().OnClick())
                Assert.Equal(tick, reopened)
            Next
        Finally
            SettingsAccessor.Settings.closeMainDialog = before
            SettingsAccessor.Settings.Save()
        End Try
    End Sub

    ''' <summary>View Log shows the lines of the extension's log, the last one written just before.</summary>
    <Fact>
    Public Sub ViewLogShowsTheLogsLines()
        Dim line As String = "view log " & Guid.NewGuid().ToString("N")
        Assert.True(DialogHelper.ShowMessage(line, "", False))
        Dim shown As String() = Nothing
        WhileModal(Sub(f)
                       shown = CType(f, LogForm).LogTextBox.Lines
                       CType(f, LogForm).CloseButton.PerformClick()
                   End Sub, Sub() Call New JalneVik.ETGWViewLog().OnClick())
        Assert.Equal(File.ReadAllLines(DialogHelper.LogPath), shown)
        Assert.Equal(line, shown.Last())
    End Sub

    ''' <summary>A TIN folder filled as the start's `tool` fills it passes the tool's Validate as a TIN layer.</summary>
    <Fact>
    Public Sub TheStartsFillMakesATinFolderATinLayerValue()
        Dim folder = JobData.NewFolder("tinfill")
        Dim tin = Path.Combine(folder, "square")
        Directory.CreateDirectory(tin)
        Try
            Dim tool As IGPFunction = New JalneVik.LORBEVANEsriTINToPolygonZ
            Dim params = tool.ParameterInfo
            ArcMap.Program.Fill(params, {tin, Path.Combine(folder, "tri.shp")})
            Dim messages = tool.Validate(params, True, New GPEnvironmentManager)
            For i = 0 To messages.Count - 1
                Assert.False(messages.GetMessage(i).IsError, messages.GetMessage(i).Description)
            Next
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub
    ''' <summary>The close-main setting: on, WizardForm closes once the wizard opened from it (Go) ends; off, it stays open.</summary>
    <Fact>
    Public Sub WizardFormClosesAfterItsWizardOnlyWithTheCloseMainSetting()
        Dim before As Boolean = SettingsAccessor.Settings.closeMainDialog
        Dim sShp As String = Path.Combine(JobData.NewFolder("closemain"), "wells.shp")
        JobData.MakeClass(sShp, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, "NAME:S", False, JobData.Row({1.0, 1.0}, "a"))
        ArcMap.Program.MainWindow({sShp})
        Try
            For Each closeMain In {True, False}
                SettingsAccessor.Settings.closeMainDialog = closeMain
                Using wf As New WizardForm
                    wf.Show()
                    wf.BndPoints.PerformClick()
                    wf.DgvWizards.CurrentCell = wf.DgvWizards.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value).StartsWith("DispersePoints")).Cells(0)
                    Dim opened As Form = Nothing
                    WhileModal(Sub(f)
                                   opened = f
                                   f.Close()
                               End Sub, Sub() wf.BtnGo.PerformClick())
                    Assert.IsType(Of JalneVik.DispersePointsWizard)(opened)
                    Assert.Equal(Not closeMain, wf.Visible)
                End Using
            Next
        Finally
            SettingsAccessor.Settings.closeMainDialog = before
        End Try
    End Sub
End Class
