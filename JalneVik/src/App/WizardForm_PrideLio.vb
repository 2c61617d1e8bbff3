' A launcher window that lists geoprocessing wizards in thirteen categories and opens the one the
' user picks. Each category button owns one space-separated group of wizard class names, and
' picking a button refills the grid with one row per wizard, or one row per function key for
' wizards that serve several. Rows are opened by reflection, modally. Clicks, cell entry and keys
' all share clickedRowIndex. The constructor restores window geometry, active category and
' help-pane state from the settings, and OnDeactivate writes them back.
Imports System
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms

Namespace App
Partial Friend Class WizardForm
    Inherits Form

#Region "Properties"
    Private wizAppMode As Boolean
    ''' <summary>
    ''' Grid row chosen by click or cell entry, or -1 for none; openWizard ignores any value outside
    ''' the current rows, so -1 opens nothing.
    ''' </summary>
    Private clickedRowIndex As Integer
    ''' <summary>
    ''' Application directory joined with a resource path; only used to build the help page address.
    ''' </summary>
    Private DirectoryPath As String
    ''' <summary>
    ''' Caption of each category button, keyed by button name; filled by initFavouriteButtons.
    ''' </summary>
    Private wizCategories As Dictionary(Of String, String)
    ''' <summary>
    ''' True while the help pane is shown; the collapsed window is pinned to a width of 215. Saved
    ''' as helpDisplay on deactivation.
    ''' </summary>
    Private expandLinks As Boolean
    ''' <summary>
    ''' 1-based index of the active category. It matches the button's Tag and selects
    ''' wizGroups(index - 1).
    ''' </summary>
    Private bclickCounter As Integer
    ''' <summary>
    ''' Name of the active category button; the button whose name matches is drawn with imageRed
    ''' when the mouse leaves it.
    ''' </summary>
    Private activeKey As String
    ''' <summary>
    ''' Green marks a hovered button or a wizard whose class is present, red the active category,
    ''' and grey an idle button or a wizard whose class is absent.
    ''' </summary>
    Private imageGreen As Image
    Private imageRed As Image
    Private imageGrey As Image
    Private tips As ToolTip
    ''' <summary>
    ''' Extra width added to the 215-pixel minimum when the help pane opens, giving a minimum of
    ''' 315.
    ''' </summary>
    Private bigwizWidth As Integer
    Private bigwizHeight As Integer
#End Region

    Public Sub New()

        clickedRowIndex = -1
        DirectoryPath = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.ane(127195)
        wizCategories = New Dictionary(Of String, String)
        bclickCounter = 1
        activeKey = ResourceLoader.ane(16459)
        imageGreen = ImageResources.btn15
        imageRed = ImageResources.btn25
        imageGrey = ImageResources.btnGrey
        tips = New ToolTip()
        bigwizWidth = 100
        bigwizHeight = 100
        ' Processes pending window messages before the controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        ' Must follow InitializeComponent because it uses the category buttons, as does the next
        ' call.
        setDefaultFavButtons()

        ' Sets the button Tags that BndButton_Click later reads as the category index.
        initFavouriteButtons()
        ' A failure anywhere in restoring the saved state shows a message and the window keeps
        ' whatever was set so far; the handlers below are wired either way.
        Try
            expandLinks = SettingsAccessor.Settings.helpDisplay
            If expandLinks Then
                BtnExpand.Image = ImageResources.arrows_close
                tips.SetToolTip(BtnExpand, ResourceLoader.ane(152025))
            Else
                BtnExpand.Image = ImageResources.arrows_open
                tips.SetToolTip(BtnExpand, ResourceLoader.ane(152006))
            End If
            tips.SetToolTip(BtnAbout, ResourceLoader.ane(307))
            tips.SetToolTip(BtnSettings, ResourceLoader.ane(152118))
            tips.SetToolTip(BtnLog, ResourceLoader.ane(152159))

            ' Chooses the captions and tooltips of the request and register buttons.
            If SharedDefinitions.LimitsDisabled Then
                BtnRequest.Text = ResourceLoader.ane(152192)
                BtnRegister.Text = ResourceLoader.ane(152207)
                tips.SetToolTip(BtnRequest, ResourceLoader.ane(152222))
                tips.SetToolTip(BtnRegister, ResourceLoader.ane(1449))
            Else
                BtnRequest.Text = ResourceLoader.ane(152273)
                BtnRegister.Text = ResourceLoader.ane(1480)
                tips.SetToolTip(BtnRequest, ResourceLoader.ane(152296))
                tips.SetToolTip(BtnRegister, ResourceLoader.ane(152337))

            End If
            LookupTables.acm()
            NativeMethods.hu()

            Dim sVersion, sInstVersion As String
            sVersion = String.Empty : sInstVersion = String.Empty
            wizAppMode = KeyTable.ff()
            ' A saved index of 0 or less leaves the grid empty until a category is clicked.
            If SettingsAccessor.Settings.activeIndex > 0 Then
                bclickCounter = SettingsAccessor.Settings.activeIndex
                ' An empty saved category keeps the default key; fillWizardMenu falls back to
                ' bclickCounter when the key matches no button.
                If SettingsAccessor.Settings.activeCategory <> String.Empty Then activeKey = SettingsAccessor.Settings.activeCategory
                fillDataGridView(bclickCounter)
                clickedRowIndex = -1
                fillWizardMenu(activeKey)
                DgvWizards.Dock = DockStyle.Fill
                DgvWizards.BringToFront()
                DgvWizards.Refresh()
                ' The grid selects a row on its own after filling. That row is deselected and
                ' clickedRowIndex reset, so Go and Enter open nothing until the user picks.
                If DgvWizards.SelectedRows.Count > 0 Then DgvWizards.SelectedRows(0).Selected = False
                DgvWizards.Refresh()
                clickedRowIndex = -1
            End If
            Dim helpUrl = ResourceLoader.ane(140482) & DirectoryPath & ResourceLoader.ane(152370)
            HelpBrowser.Navigate(helpUrl)

            ' A saved position is kept only while the whole window fits on the screen. For
            ' example, with a 1920-wide screen and a saved width of 400, a saved left of 1600
            ' exceeds 1520, so Left becomes 0.
            Dim currentScreen = AppServices.ComputerInstance.Screen.Bounds
            Dim maxScreenWidth As Integer = currentScreen.Width
            Dim maxScreenHeight As Integer = currentScreen.Height
            If (SettingsAccessor.Settings.wizLeft < 0 Or SettingsAccessor.Settings.wizLeft > maxScreenWidth - SettingsAccessor.Settings.wizWidth) Then
                Me.Left = 0
            Else
                Me.Left = SettingsAccessor.Settings.wizLeft
            End If
            If (SettingsAccessor.Settings.wizTop < 0 Or SettingsAccessor.Settings.wizTop > maxScreenHeight - SettingsAccessor.Settings.wizHeight) Then
                Me.Top = 0
            Else
                Me.Top = SettingsAccessor.Settings.wizTop
            End If
            ' Height is restored unchecked here; in the collapsed branch the minimum and maximum
            ' set below then hold it between 450 and 1500.
            Me.Height = SettingsAccessor.Settings.wizHeight

            If expandLinks Then
                ' The saved width is used only with the help pane open; collapsed, the width is
                ' fixed at 215.
                Me.Width = SettingsAccessor.Settings.wizWidth
            Else
                Me.MaximumSize = New Size(215, 1500)
                Me.MinimumSize = New Size(215, 450)
                Me.Width = 215
                BtnExpand.Image = ImageResources.arrows_open
                tips.RemoveAll()
                tips.SetToolTip(BtnExpand, ResourceLoader.ane(152006))
            End If

        Catch ex As Exception
            ' Shows the message of the exception just caught.
            MsgBox(Err.Description)
        End Try

        ' Handlers are attached only after the saved state is restored, so filling the grid above
        ' raises no grid handlers.
        AddHandler Shown, AddressOf WizardForm_Shown
        AddHandler BtnSettings.Click, AddressOf BtnSettings_Click
        AddHandler BtnLog.Click, AddressOf BtnLog_Click
        AddHandler BndPoints.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndPoints.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndPoints.Click, AddressOf BndButton_Click
        AddHandler BndConvert.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndConvert.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndConvert.Click, AddressOf BndButton_Click
        AddHandler BndPolygons.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndPolygons.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndPolygons.Click, AddressOf BndButton_Click
        AddHandler BndPolylines.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndPolylines.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndPolylines.Click, AddressOf BndButton_Click
        AddHandler DgvWizards.CellMouseLeave, AddressOf DgvWizards_CellMouseLeave
        AddHandler DgvWizards.CellMouseEnter, AddressOf DgvWizards_CellMouseEnter
        AddHandler DgvWizards.CellMouseDoubleClick, AddressOf DgvWizards_CellMouseDoubleClick
        AddHandler DgvWizards.CellMouseClick, AddressOf DgvWizards_CellMouseClick
        AddHandler DgvWizards.CellEnter, AddressOf DgvWizards_CellEnter
        AddHandler DgvWizards.KeyDown, AddressOf DgvWizards_KeyDown
        AddHandler DgvWizards.CellBeginEdit, AddressOf DgvWizards_CellBeginEdit
        AddHandler BtnGo.Click, AddressOf BtnGo_Click
        AddHandler BndAllocation.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndAllocation.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndAllocation.Click, AddressOf BndButton_Click
        AddHandler BndGeoproc.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndGeoproc.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndGeoproc.Click, AddressOf BndButton_Click
        AddHandler BtnExpand.Click, AddressOf BtnExpand_Click
        AddHandler BtnAbout.Click, AddressOf BtnAbout_Click
        AddHandler BtnRegister.MouseEnter, AddressOf BtnRegister_MouseEnter
        AddHandler BtnRegister.Click, AddressOf BtnRegister_Click
        AddHandler BtnRequest.MouseEnter, AddressOf BtnRequest_MouseEnter
        AddHandler BtnRequest.Click, AddressOf BtnRequest_Click
        AddHandler BndSampling.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndSampling.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndSampling.Click, AddressOf BndButton_Click
        AddHandler BndFields.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndFields.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndFields.Click, AddressOf BndButton_Click
        AddHandler BndLinRef.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndLinRef.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndLinRef.Click, AddressOf BndButton_Click
        AddHandler BndSurface.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndSurface.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndSurface.Click, AddressOf BndButton_Click
        AddHandler BndBasic.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndBasic.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndBasic.Click, AddressOf BndButton_Click
        AddHandler BndMisc.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndMisc.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndMisc.Click, AddressOf BndButton_Click
        AddHandler BndInout.MouseLeave, AddressOf BndButton_MouseLeave
        AddHandler BndInout.MouseEnter, AddressOf BndButton_MouseEnter
        AddHandler BndInout.Click, AddressOf BndButton_Click
    End Sub
    ''' <summary>
    ''' Runs each time the window loses activation, which includes opening a modal wizard, so the
    ''' state is saved before any wizard runs. While collapsed, the saved width is 215.
    ''' </summary>
    Protected Overrides Sub OnDeactivate(ByVal e As System.EventArgs)
        MyBase.OnDeactivate(e)
        SettingsAccessor.Settings.wizLeft = Me.Left
        SettingsAccessor.Settings.wizTop = Me.Top
        SettingsAccessor.Settings.wizWidth = Me.Width
        SettingsAccessor.Settings.wizHeight = Me.Height
        SettingsAccessor.Settings.activeIndex = bclickCounter
        SettingsAccessor.Settings.activeCategory = activeKey
        SettingsAccessor.Settings.helpDisplay = expandLinks
        SettingsAccessor.Settings.Save()
    End Sub

#Region "Wizard list"
    ''' <summary>
    ''' The wizards of each category, in the order of the category buttons (see bndButtons), by class
    ''' name without the "Wizard" ending. The category index bclickCounter counts from 1.
    ''' </summary>
    Private Shared ReadOnly wizGroups() As String = {
        "CleanPoint DispersePoints PointAngleAndPosition PointIntersection SnapPoints ThinPoints ConnectPoints ClosestPoints MultipointToPoint Points2LinesDirDist Points2Pies PointsToPointsZM PointsToPolylinesZM PointsToRectangles PointsToRegularPolygons SpiderDiagram SpiderAttributes",
        "PolygonToPolyline PolygonToPolylineAdvanced PolygonsToPoints PolylinesToPoints PolylinesToPolygons FeaturesTo3D FeaturesToEHPolygons ShapesToShapesZ ZMToPlain ESRITINToPolygonZ",
        "CleanPolygon AggregatePolygons DissolvePolygons EliminatePolygons FillPolygonHoles GeneralizePolygons SmoothPolygons SnapPolygons PolygonCharacteristics PolygonToMaxInscribed PartitionPolygonsWithPolylines GetAdjacentPolygons TransferPolygonAttributes CleanGaps",
        "CleanPolyline CleanDangle CleanPseudo Generalize SmoothPolylines SnapPolyline SplitPolyline SplitPolylineBasic FlipPolylines FlipPolylineZ PolylineCharacteristics Perpendiculars BufferPolylines Densify Renode CreateCenterlines CleanContours",
        "Allocate NearFeature FeatureDistance CreateClusterPolygons",
        "ClipErase MergeLayers AdvancedMerge SplitByAttributes SplitByLocation BuildConvexHull CreateConcaveHull BuildThiessen BuildPolygons",
        "PointGrid PointGridsInPolygons RandomPointsInPolygons RandomPointsOnPolyline PointsOnPolylines StationPoints StationLines",
        "MarkDuplicates RemoveExactDuplicates",
        "CalibrateRoutes CreateRoutes DissolveEvents OverlayEvents LocatePoints LocatePolygons",
        "AnalizeTIN BuildPolygonZTIN InterpolateContours InterpolateZforPoints ZChars",
        "ExportNodes CogoInverse",
        "ReverseGeocode Generate",
        "ExportToGoogle ImportFromGoogle Ungenerate"}

    ''' <summary>
    ''' The order must match wizGroups: position n (from 0) holds the button whose Tag is n + 1. A
    ''' new array is built on each call.
    ''' </summary>
    Private Function bndButtons() As Button()
        Return New Button() {BndPoints, BndConvert, BndPolygons, BndPolylines, BndAllocation, BndGeoproc, BndSampling, BndFields, BndLinRef, BndSurface, BndBasic, BndMisc, BndInout}
    End Function

    ''' <summary>
    ''' The function keys of the wizards that serve several functions (their constructor takes the key);
    ''' each key is a row of its own. {Nothing} for a wizard of one function.
    ''' </summary>
    Private Shared Function wizardModes(ByVal wizName As String) As String()
        ' A wizard listed here yields one grid row per key, captioned "name key". Since wizardOf
        ' takes the first space-separated word, a key may contain spaces, as "Points to Polyline"
        ' does, but a wizard name may not.
        Select Case wizName
            Case "ClosestPoints" : Return {"Points2Lines", "Lines2Lines", "Lines2Points"}
            Case "PointsToPolylinesZM" : Return {"PointsToLine", "PointsToArc", "Points to Polyline"}
            Case "PolygonToPolyline" : Return {ResourceLoader.getLANG(141416), ResourceLoader.getLANG(141814), ResourceLoader.getLANG(141803)}
            Case "FeaturesToEHPolygons" : Return {ResourceLoader.GetString(55572), ResourceLoader.GetString(55559), ResourceLoader.GetString(55537), "PolysToEH", "PtsToPolys", "ClipPolysWithPolys"}
            Case "ClipErase" : Return {JalneVik.msVelriVan14136, JalneVik.msETGeowizConvertGPXFiles, JalneVik.msVelriVan4_2}
            Case "DissolveEvents" : Return {ResourceLoader.GetString(142328), ResourceLoader.GetString(142394)}
            Case "OverlayEvents" : Return {JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric60), JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric80)}
        End Select
        ' A single Nothing, rather than an empty array, makes fillDataGridView add exactly one
        ' plain row, whose Tag Nothing later selects the parameterless constructor.
        Return {Nothing}
    End Function

    ''' <summary>The wizard class of a listed name; Nothing when it is not in the build.</summary>
    Private Shared Function wizardType(ByVal wizName As String) As Type
        ' Assembly.GetType returns Nothing for an unknown name rather than throwing. For example,
        ' "ClipErase" looks up "JalneVik.ClipEraseWizard", with the case as written.
        Return GetType(WizardForm).Assembly.GetType("JalneVik." & wizName & "Wizard")
    End Function

    Private Sub setDefaultFavButtons()
        For Each b In bndButtons()
            b.Image = imageGrey
        Next
    End Sub

    ''' <summary>Numbers the category buttons from 1 (their Tag) and keeps each key (the button's name) with its caption.</summary>
    Private Sub initFavouriteButtons()
        Dim i As Integer
        For Each b In bndButtons()
            ' i is incremented before use, so the first button gets Tag 1. The dictionary indexer
            ' overwrites a repeated name instead of throwing.
            i += 1 : b.Tag = i : wizCategories(b.Name) = b.Text
        Next
    End Sub

    ''' <summary>Lists the wizards of a category; a wizard whose class is not in the build gets the grey image.</summary>
    Private Sub fillDataGridView(ByVal index As Integer)
        ' index must lie in 1 to 13; 0 or 14 throws IndexOutOfRangeException. For example, index 8
        ' reads wizGroups(7) and lists two rows.
        DgvWizards.Rows.Clear()
        For Each entry In wizGroups(index - 1).Split(" "c)
            For Each mode In wizardModes(entry)
                ' Rows.Add returns the index of the new row, which is used to store the function
                ' key in its Tag. For example, "ClosestPoints" gives three rows, the first
                ' captioned "ClosestPoints Points2Lines" with Tag "Points2Lines".
                DgvWizards.Rows(DgvWizards.Rows.Add(If(mode Is Nothing, entry, entry & " " & mode), If(wizardType(entry) Is Nothing, imageGrey, imageGreen))).Tag = mode
            Next
        Next
    End Sub

    ''' <summary>Stacks the category buttons up to the active one at the top and the rest at the bottom, the list between them.</summary>
    Private Sub fillWizardMenu(ByVal key As String)
        Dim bands = bndButtons()
        ' FindIndex gives -1 when no button has this name.
        Dim active = System.Array.FindIndex(bands, Function(b) b.Name = key)
        If active < 0 Then active = bclickCounter - 1
        ' Docking is laid out from the last-added control to the first. Adding the grid first
        ' makes it dock last, so its Fill takes the space left between the two stacks.
        PnlWizards.Controls.Clear()
        PnlWizards.Controls.Add(DgvWizards)
        ' Added in ascending order, the buttons after the active one stack at the bottom in their
        ' own order. For example, with active = 2, buttons 3 to 12 sit below the list.
        For i = active + 1 To bands.Length - 1
            bands(i).Dock = DockStyle.Bottom : bands(i).Image = imageGrey : PnlWizards.Controls.Add(bands(i))
        Next
        ' Added from the active button down to button 0, which is added last and docks first, so
        ' the top stack reads 0, 1, ..., active, with the active one red and next to the list.
        For i = active To 0 Step -1
            bands(i).Dock = DockStyle.Top : bands(i).Image = If(i = active, imageRed, imageGrey) : PnlWizards.Controls.Add(bands(i))
        Next
    End Sub

    ''' <summary>A new wizard of a row (given its function key when the row has one); Nothing when its class is not in the build.</summary>
    Friend Function wizardOf(ByVal rowIndex As Integer) As Form
        Dim row = DgvWizards.Rows(rowIndex)
        ' The class name is the first word of the caption; see wizardModes.
        Dim t = wizardType(CStr(row.Cells(0).Value).Split(" "c)(0))
        If t Is Nothing Then Return Nothing
        ' With a Tag, the constructor taking one key is called. An exception thrown inside that
        ' constructor arrives wrapped in TargetInvocationException, which openWizard catches.
        Return CType(Activator.CreateInstance(t, If(row.Tag Is Nothing, New Object() {}, {row.Tag})), Form)
    End Function

    ''' <summary>
    ''' Opens the wizard of a row, modal; a wizard that closed itself while created (no layer to offer)
    ''' is not shown. With the setting closeMainDialog on, this window closes once the wizard ends.
    ''' </summary>
    Private Sub openWizard(ByVal rowIndex As Integer)
        ' Guards the -1 of "no row", header clicks and an index left over from a longer list.
        If rowIndex < 0 Or rowIndex >= DgvWizards.Rows.Count Then Exit Sub
        Try
            Dim wiz = wizardOf(rowIndex)
            If wiz IsNot Nothing AndAlso Not wiz.IsDisposed Then
                wiz.ShowDialog(Me)
                ' ShowDialog does not dispose the form, so it is disposed here once the wizard
                ' returns.
                wiz.Dispose()
                ' The setting is read as a string and compared without regard to case.
                If UCase(New ErrorReport().Get_CloseMainForm()) = "TRUE" Then Me.Close()
            End If
        Catch ex As System.Reflection.TargetInvocationException
            ' Shows the message of the exception raised inside the wizard's constructor rather
            ' than the reflection wrapper.
            MsgBox(ex.InnerException.Message)
        End Try
    End Sub

    Private Sub BndButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The Tag was set by initFavouriteButtons; it equals the button's 1-based position in
        ' bndButtons.
        bclickCounter = CInt(CType(sender, Button).Tag)
        activeKey = CType(sender, Button).Name
        fillDataGridView(bclickCounter)
        fillWizardMenu(activeKey)
        DgvWizards.Dock = DockStyle.Fill
        DgvWizards.BringToFront()
        ' A newly chosen category starts with no chosen row, the same rule as in the constructor.
        DgvWizards.ClearSelection()
        clickedRowIndex = -1
    End Sub

    Private Sub BndButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, Button).Image = imageGreen
    End Sub

    Private Sub BndButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' On leaving, the active category returns to red and any other button to grey.
        CType(sender, Button).Image = If(CType(sender, Button).Name = activeKey, imageRed, imageGrey)
    End Sub

    ''' <summary>The grid selects its first row when shown; no row counts as chosen until the user clicks.</summary>
    Private Sub WizardForm_Shown(ByVal sender As Object, ByVal e As EventArgs)
        DgvWizards.ClearSelection()
        clickedRowIndex = -1
    End Sub

    Private Sub DgvWizards_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' The hand cursor marks the column where one click runs the wizard.
        If e.ColumnIndex = WizRun.Index Then DgvWizards.Cursor = Cursors.Hand
    End Sub

    Private Sub DgvWizards_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        DgvWizards.Cursor = Cursors.Default
    End Sub

    Private Sub DgvWizards_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' Any cell click records the row, but only the run column opens it. A header click gives
        ' row -1, which openWizard ignores.
        clickedRowIndex = e.RowIndex
        If e.ColumnIndex = WizRun.Index Then openWizard(e.RowIndex)
    End Sub

    Private Sub DgvWizards_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' A double click on any cell opens its row.
        openWizard(e.RowIndex)
    End Sub

    Private Sub DgvWizards_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Keeps the chosen row in step with keyboard navigation, so Enter and Go open the row
        ' holding the current cell.
        clickedRowIndex = e.RowIndex
    End Sub

    Private Sub DgvWizards_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Both statements depend on Enter. The key is marked handled and the last recorded row is
        ' opened.
        If e.KeyCode = Keys.Enter Then e.Handled = True : openWizard(clickedRowIndex)
    End Sub

    Private Sub DgvWizards_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        ' Cancelling every edit keeps the captions, which wizardOf parses, unchanged.
        e.Cancel = True
    End Sub

    Private Sub BtnGo_Click(ByVal sender As Object, ByVal e As EventArgs)
        openWizard(clickedRowIndex)
    End Sub

    ''' <summary>Shows or hides the help pane, with the same width rule as the constructor.</summary>
    Private Sub BtnExpand_Click(ByVal sender As Object, ByVal e As EventArgs)
        expandLinks = Not expandLinks
        If expandLinks Then
            ' Size.Empty lifts the maximum. For example, a width of 215 saved while collapsed
            ' becomes Math.Max(215, 315) = 315 on the next line.
            Me.MaximumSize = Size.Empty : Me.MinimumSize = New Size(215 + bigwizWidth, 450)
            Me.Width = Math.Max(SettingsAccessor.Settings.wizWidth, Me.MinimumSize.Width)
            BtnExpand.Image = ImageResources.arrows_close
            tips.SetToolTip(BtnExpand, ResourceLoader.ane(152025))
        Else
            ' Same collapsed limits as the constructor: the width is fixed at 215 and the height
            ' is held between 450 and 1500.
            Me.MaximumSize = New Size(215, 1500) : Me.MinimumSize = New Size(215, 450) : Me.Width = 215
            BtnExpand.Image = ImageResources.arrows_open
            tips.SetToolTip(BtnExpand, ResourceLoader.ane(152006))
        End If
    End Sub

    Private Sub BtnAbout_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' This and the next four buttons each create a new command object and call its OnClick.
        Call New JalneVik.CYVOVOAbout().OnClick()
    End Sub

    Private Sub BtnSettings_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New JalneVik.ETGWSettings().OnClick()
    End Sub

    Private Sub BtnLog_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New JalneVik.ETGWViewLog().OnClick()
    End Sub

    Private Sub BtnRegister_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New JalneVik.ETGWRegister().OnClick()
    End Sub

    Private Sub BtnRequest_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New JalneVik.ETGWRequest().OnClick()
    End Sub

    Private Sub BtnRegister_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' A control's Cursor applies only while the pointer is over that control, so no reset on
        ' leave is needed.
        BtnRegister.Cursor = Cursors.Hand
    End Sub

    Private Sub BtnRequest_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        BtnRequest.Cursor = Cursors.Hand
    End Sub
#End Region
End Class
End Namespace
