' Builds a point grid feature class over a rectangular extent and adds it to the focus map,
' through a multi-page wizard form. The constructor fills the layer combo with a current-extent
' entry plus the map's layer names. Choosing an entry loads its spatial reference and extent into
' the shared fields pSpatialRef, pSpatialRefOut and pEnvpInput, and picking an output path fills
' pGxDSFull. The options page picks an output coordinate system and, when the units differ,
' whether the extent is typed in input or output units. SetCursorValues revalidates the extent and
' spacing text on each edit to gate Finish. The finish handler parses those texts, projects the
' envelope if needed and passes everything to FeatureClassFactory.CreatePointGrid.
#Region "Imports statements"
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports App
#End Region

Namespace JalneVik
Partial Public Class PointGridWizard

#Region "Class level variables"
    ''' <summary>
    ''' Output dataset chosen through the save dialog in cmdResultShape_Click. At Finish it supplies
    ''' the full name and, when classReplace is set, the location used to delete an existing dataset
    ''' first.
    ''' </summary>
    Dim pGxDSFull As AppContext.DatasetNameInfo
    ''' <summary>
    ''' Spatial reference of the selected layer or of the map, set by GetInputGeometry. It is the
    ''' source system for projection and decides whether the angle buttons are shown.
    ''' </summary>
    Dim pSpatialRef As ISpatialReference
    ''' <summary>
    ''' Target spatial reference. It is reset to pSpatialRef when a layer is chosen, when the picker
    ''' is cancelled, or when the picked system cannot be projected to.
    ''' </summary>
    Dim pSpatialRefOut As ISpatialReference
    ''' <summary>
    ''' Extent in input units, captured by GetInputGeometry and kept unprojected so opInput_Click
    ''' can refill the extent boxes in either unit system.
    ''' </summary>
    Dim pEnvpInput As IEnvelope
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Loads the layer names before the form is shown. If there are no layers, or the lookup
    ''' returns Nothing, the user is told, the form closes and the constructor exits before the
    ''' combo is filled.
    ''' </summary>
    Public Sub New()
        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim intI As Integer
        Dim layerNames As New Collection 'collection of layer names in the map
        'add layer names to the collection
        layerNames = LayerLookup.GetLayersNames(ResourceLoader.GetString(111004))
        If layerNames Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        Else
            If layerNames.Count = 0 Then
                Dim X As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
                Me.Close()
                Exit Sub
            End If
        End If
        'add layer names to combo boxes
        Me.cmbLay.Items.Add(ResourceLoader.GetString(302672))
        ' The collection is one-based, so the loop runs from 1 to Count; with three layers the
        ' combo ends with four entries.
        For intI = 1 To layerNames.Count
            Me.cmbLay.Items.Add(layerNames.Item(intI))
        Next intI
        Me.IntroPage.HelpText = ResourceLoader.GetString(304668)
        Me.OptionsPage.HelpText = ResourceLoader.GetString(305106)
        Me.FinalPage.HelpText = ResourceLoader.GetString(305452)
    End Sub
#End Region

#Region "KeyDown Event - enables press F1 to work"
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PointGridWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(304522))
        End Select
    End Sub
#End Region

#Region "Wizard Buttons"
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(304522))
    End Sub

    ''' <summary>
    ''' Asks for confirmation and closes only on Yes; No leaves all wizard state as it was.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim X As MsgBoxResult = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ResourceLoader.GetString(203440))
        If X = MsgBoxResult.Yes Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Parses the extent and spacing texts, deletes an existing target when replace was chosen,
    ''' projects the envelope if needed and creates the grid. It then adds the grid to the map and
    ''' shows the outcome in a result dialog. Any exception, including a CDbl conversion failure, is
    ''' shown in a message box and the wizard stays open.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim dCellY As Double
        Dim dCellX As Double
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pMap As IMap
        Dim pDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pDoc.FocusMap
        Dim blnProject As Boolean
        Dim frmResult As ResultLogoForm
        Dim pEnvp As IEnvelope
        Dim pFc As IFeatureClass
        Dim strTitle As String
        Dim strLayer As String
        Dim strError As String
        Dim strShape As String
        Dim strOutput As String
        Try
            strTitle = Me.Text
            strLayer = Me.cmbLay.Text
            ' The envelope is built from the text boxes, not from pEnvpInput, so edits made after
            ' ticking ChangeCheckBox are used.
            pEnvp = New EnvelopeClass
            pEnvp.XMin = CDbl(Me.XMinTextBox.Text)
            pEnvp.XMax = CDbl(Me.XMaxTextBox.Text)
            pEnvp.YMin = CDbl(Me.YMinTextBox.Text)
            pEnvp.YMax = CDbl(Me.YMaxTextBox.Text)
            strOutput = pGxDSFull.fullName
            ' The existing dataset is deleted before creation. If the deletion fails, the error is
            ' shown in the description label, the output path box is cleared and the wizard stays
            ' open.
            If pGxDSFull.classReplace Then
                If Not AppContext.DeleteDataset(pGxDSFull.locationPath, pGxDSFull.baseName, pGxDSFull.locationCategory) Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & pGxDSFull.fullName & ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' The shape code and spacing come from whichever option is checked. Square and
            ' triangle pass only an X spacing with Y set to 0, and rectangle passes both. If no
            ' option is checked, the shape stays empty and both spacings stay 0.
            strShape = String.Empty
            If Me.SquareOption.Checked Then
                strShape = ResourceLoader.GetString(60890)
                dCellX = CDbl(Me.CellXTextBox.Text)
                dCellY = 0
            ElseIf Me.RectangleOption.Checked Then
                strShape = ResourceLoader.GetString(55801)
                dCellX = CDbl(Me.CellXTextBox.Text)
                dCellY = CDbl(Me.CellYTextBox.Text)
            ElseIf Me.TriangleOption.Checked Then
                strShape = ResourceLoader.GetString(60903)
                dCellX = CDbl(Me.CellXTextBox.Text)
                dCellY = 0
            End If
            ' Projection happens only when the two systems differ by name and the extent was typed
            ' in input units. With OutputOption checked, opInput_Click has already filled the
            ' boxes with output coordinates, so no projection is applied.
            blnProject = False
            If pSpatialRef.Name <> pSpatialRefOut.Name Then
                If Me.InputOption.Checked Then
                    blnProject = True
                End If
            End If
            If blnProject Then
                ' The envelope is tagged with its source system before Project so the conversion
                ' knows which system it starts from.
                pEnvp.SpatialReference = pSpatialRef
                pEnvp.Project(pSpatialRefOut)
            End If
            strError = String.Empty
            frmResult = New ResultLogoForm
            frmResult.Text = strTitle
            pFc = Nothing
            ' Opens a log bracket: a start entry before creation, then a success or failure entry
            ' followed by a closing entry.
            DialogHelper.LogAction(ResourceLoader.GetString(155480), strTitle, True)
            pFc = FeatureClassFactory.CreatePointGrid(strOutput, pEnvp, pSpatialRefOut, strShape, dCellX, dCellY)
            If Not pFc Is Nothing Then
                LayerLookup.AddLayerToMap(pFc, pMap)
                frmResult.ResultLabel.Text = ResourceLoader.GetString(137087)
                DialogHelper.LogAction(ResourceLoader.GetString(54127), strTitle, True)
                DialogHelper.LogAction(ResourceLoader.GetString(54036), "", False)
            Else
                If strError = String.Empty Then
                    frmResult.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    frmResult.ResultLabel.Text = strError
                End If
                DialogHelper.LogAction(ResourceLoader.GetString(54021), strTitle, True)
                DialogHelper.LogAction(ResourceLoader.GetString(54036), "", False)
            End If
            ' The result dialog is placed at this form's top-left corner and shares its owner, so
            ' it appears over the same host window.
            frmResult.StartPosition = FormStartPosition.Manual
            frmResult.Left = Me.Left
            frmResult.Top = Me.Top
            frmResult.Owner = Me.Owner
            frmResult.ShowDialog()
            frmResult.Dispose()
            Close()
            Me.Finalize()
        Catch ex As Exception
            ' The closing log entry is written here as well, so the bracket opened before creation
            ' is also closed when an exception occurs.
            DialogHelper.LogAction(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
#End Region

#Region "Rechercher les coordonnées du système de projection"

    ''' <summary>
    ''' Loads the chosen layer's or map's spatial reference and extent, and resets the output system
    ''' to match. It shows the output path controls and fills the extent boxes in input units,
    ''' formatted with a resource format string.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.GetInputGeometry(Me.cmbLay.Text)
        Dim strName As String = NativeMethods.SpRefUnit(pSpatialRef)
        ' The input and output labels show the same text because GetInputGeometry has just set
        ' pSpatialRefOut to pSpatialRef.
        Me.InLabel.Text = pSpatialRef.Name & ResourceLoader.GetString(301945) & strName
        Me.OutLabel.Text = Me.InLabel.Text
        Me.UnitsLabel.Text = strName
        Me.C1Label.Text = strName
        Me.XMinTextBox.Text = pEnvpInput.XMin.ToString(ResourceLoader.GetString(135633))
        Me.XMaxTextBox.Text = pEnvpInput.XMax.ToString(ResourceLoader.GetString(135633))
        Me.YMinTextBox.Text = pEnvpInput.YMin.ToString(ResourceLoader.GetString(135633))
        Me.YMaxTextBox.Text = pEnvpInput.YMax.ToString(ResourceLoader.GetString(135633))
        ' The X-spacing button, which opens AngleInputForm, is shown only when the input system is
        ' not projected.
        If TypeOf pSpatialRef Is IProjectedCoordinateSystem Then
            Me.CellXButton.Visible = False
        Else : Me.CellXButton.Visible = True
        End If
        Call ToggleNext()
    End Sub

    ''' <summary>
    ''' A layer must be chosen first. If the save dialog is cancelled, the path box is cleared so
    ''' that ToggleNext disables Next.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim X As MsgBoxResult = MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        If AppContext.Common_SavePath(ResourceLoader.GetString(203880), pGxDSFull, Me) Then
            Me.txtResult.Text = pGxDSFull.fullName
        Else : Me.txtResult.Text = String.Empty
        End If
        Call ToggleNext()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is set; with a layer chosen
    ''' but no path, Next stays disabled.
    ''' </summary>
    Private Sub ToggleNext()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else : If Me.txtResult.Text = vbNullString Then
                Me.MainWizard.CurrentPage.NextEnabled = False
            Else : Me.MainWizard.CurrentPage.NextEnabled = True
            End If
        End If
    End Sub

#End Region

#Region "Page 2 : Get Spatial Reference"
    ''' <summary>
    ''' Opens the coordinate-system picker, seeded with the input system and its precision flags. A
    ''' system that cannot be projected from the input is rejected: the output is reset to the
    ''' input, an error is shown and Next is disabled. The unit-choice options appear only when the
    ''' unit names of the two systems differ.
    ''' </summary>
    Private Sub btnSR_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OutputCsButton.Click
        pSpatialRefOut = NativeMethods.GetUserSpatialRef(pSpatialRef, pSpatialRef.HasXYPrecision, pSpatialRef.HasZPrecision, pSpatialRef.HasMPrecision, Me.Handle.ToInt32)
        If Not pSpatialRefOut Is Nothing Then
            'Sortir de l'atelier si l'utilisateur choisit une projection qui ne projette pas entre elles deux Systèmes de Coordonnées
            If Not NativeMethods.CanProject(pSpatialRef, pSpatialRefOut) Then
                pSpatialRefOut = pSpatialRef
                Me.MainWizard.labDescription.Text = ResourceLoader.GetString(301952)
                Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Me.MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
            Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
            Dim strName As String = NativeMethods.SpRefUnit(pSpatialRef)
            Dim strNameOut As String = NativeMethods.SpRefUnit(pSpatialRefOut)
            Me.OutLabel.Text = pSpatialRefOut.Name & ResourceLoader.GetString(301945) & strNameOut
            If strName <> strNameOut Then
                Me.OutUnitsLabel.Visible = True
                Me.InputOption.Visible = True
                Me.OutputOption.Visible = True
            Else
                Me.OutUnitsLabel.Visible = False
                Me.InputOption.Visible = False
                Me.OutputOption.Visible = False
            End If
        Else
            ' Cancelling the picker keeps input and output identical, so Finish will not project.
            pSpatialRefOut = pSpatialRef
        End If
        ' Restores the help text and re-enables Next when a layer is selected.
        Call ToggleNextWizard1()
    End Sub

    ''' <summary>
    ''' Refills the extent boxes and unit labels in the chosen unit system. Input units use
    ''' pEnvpInput directly. Output units use a projected clone, so pEnvpInput stays in input units
    ''' for later toggles.
    ''' </summary>
    Private Sub opInput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InputOption.Click, OutputOption.Click
        If Me.InputOption.Checked = True Then
            Dim strName As String = NativeMethods.SpRefUnit(pSpatialRef)
            Me.UnitsLabel.Text = strName
            Me.C1Label.Text = strName
            Me.XMinTextBox.Text = pEnvpInput.XMin.ToString(ResourceLoader.GetString(135633))
            Me.XMaxTextBox.Text = pEnvpInput.XMax.ToString(ResourceLoader.GetString(135633))
            Me.YMinTextBox.Text = pEnvpInput.YMin.ToString(ResourceLoader.GetString(135633))
            Me.YMaxTextBox.Text = pEnvpInput.YMax.ToString(ResourceLoader.GetString(135633))
            ' Angle buttons follow the system being typed in; the Y button is shown only for the
            ' rectangle shape, which alone uses a Y spacing.
            If TypeOf pSpatialRef Is IProjectedCoordinateSystem Then
                Me.CellXButton.Visible = False : Me.CellYButton.Visible = False
            Else : Me.CellXButton.Visible = True
                If Me.RectangleOption.Checked = True Then Me.CellYButton.Visible = True
            End If
        Else
            Dim strNameOut As String = NativeMethods.SpRefUnit(pSpatialRefOut)
            Me.UnitsLabel.Text = strNameOut
            Me.C1Label.Text = strNameOut
            Dim pEnvpOutput As IEnvelope
            ' The clone is needed because Project changes the envelope in place.
            pEnvpOutput = CType(pEnvpInput, IClone).Clone
            pEnvpOutput.Project(pSpatialRefOut)
            Me.XMinTextBox.Text = pEnvpOutput.XMin.ToString(ResourceLoader.GetString(135633))
            Me.XMaxTextBox.Text = pEnvpOutput.XMax.ToString(ResourceLoader.GetString(135633))
            Me.YMinTextBox.Text = pEnvpOutput.YMin.ToString(ResourceLoader.GetString(135633))
            Me.YMaxTextBox.Text = pEnvpOutput.YMax.ToString(ResourceLoader.GetString(135633))
            'Vérifier s'il est nécessaire de projeter des coordonnées
            If TypeOf pSpatialRefOut Is IProjectedCoordinateSystem Then
                Me.CellXButton.Visible = False : Me.CellYButton.Visible = False
            Else : Me.CellXButton.Visible = True
                If Me.RectangleOption.Checked = True Then Me.CellYButton.Visible = True
            End If
        End If

    End Sub
#End Region

#Region "Page Change Event"
    ''' <summary>
    ''' Entering the options page refreshes the Next state. Entering the final page runs validation
    ''' at once, so Finish matches the current texts.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal targetpage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If (targetpage Is Me.OptionsPage) Then
            Call ToggleNextWizard1()
        ElseIf (targetpage Is Me.FinalPage) Then
            Call SetCursorValues()
        End If
    End Sub
#End Region

#Region "Wizard1 Preview"
    ''' <summary>
    ''' Unlike ToggleNext, this ignores the output path and needs only a layer selection. It also
    ''' clears any red error text left by btnSR_Click.
    ''' </summary>
    Private Sub ToggleNextWizard1()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else
            Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
            Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub
#End Region

#Region "Output Extent"
    ''' <summary>
    ''' The extent boxes are editable only while the box is ticked; otherwise they keep the values
    ''' filled in from the layer.
    ''' </summary>
    Private Sub chkChange_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeCheckBox.CheckedChanged
        If Me.ChangeCheckBox.Checked Then
            Me.XMinTextBox.Enabled = True
            Me.XMaxTextBox.Enabled = True
            Me.YMinTextBox.Enabled = True
            Me.YMaxTextBox.Enabled = True
        Else
            Me.XMinTextBox.Enabled = False
            Me.XMaxTextBox.Enabled = False
            Me.YMinTextBox.Enabled = False
            Me.YMaxTextBox.Enabled = False
        End If
    End Sub
#End Region

#Region "Key filtering"
    ''' <summary>
    ''' Key filtering is delegated to NativeMethods, and the returned flag marks rejected keys as
    ''' handled so they do not reach the box. The spacing boxes use ev_KeyPress with False; the
    ''' extent boxes use ev_KeyPressNum.
    ''' </summary>
    Private Sub CellTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CellYTextBox.KeyPress, CellXTextBox.KeyPress
        eventArgs.Handled = NativeMethods.ev_KeyPress(CType(eventSender, System.Windows.Forms.TextBox), eventArgs.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Each edit to a spacing box triggers revalidation at once.
    ''' </summary>
    Private Sub CellTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellYTextBox.TextChanged, CellXTextBox.TextChanged
        Call SetCursorValues()
    End Sub
    Private Sub txtXmin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles YMinTextBox.KeyPress, YMaxTextBox.KeyPress, XMaxTextBox.KeyPress, XMinTextBox.KeyPress
        eventArgs.Handled = NativeMethods.ev_KeyPressNum(CType(eventSender, System.Windows.Forms.TextBox), eventArgs.KeyChar)
    End Sub
    ''' <summary>
    ''' Each edit to an extent box triggers revalidation at once.
    ''' </summary>
    Private Sub txtXmin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles YMinTextBox.TextChanged, YMaxTextBox.TextChanged, XMaxTextBox.TextChanged, XMinTextBox.TextChanged
        Call SetCursorValues()
    End Sub
#End Region

#Region "Browse Button"
    ''' <summary>
    ''' Shared by both angle buttons: the sender decides which spacing box gets the value, and
    ''' cancelling the dialog leaves both boxes unchanged.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellYButton.Click, CellXButton.Click
        Dim inputForm As New AngleInputForm
        Dim formResult As DialogResult = inputForm.ShowDialog()
        If formResult = Windows.Forms.DialogResult.OK Then
            If eventSender Is Me.CellXButton Then
                Me.CellXTextBox.Text = inputForm.SelectedValue
            Else
                Me.CellYTextBox.Text = inputForm.SelectedValue
            End If
        End If
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Runs only while the final page is current. Checks run in order and stop at the first failure
    ''' with Finish disabled, so earlier messages take priority; passing them all restores the help
    ''' text and enables Finish.
    ''' </summary>
    Private Sub SetCursorValues()
        If Me.MainWizard.CurrentPage Is Me.FinalPage Then
            'Check that Envelope has a value
            If Me.XMinTextBox.Text = String.Empty _
            Or Me.XMaxTextBox.Text = String.Empty _
            Or Me.YMinTextBox.Text = String.Empty _
            Or Me.YMaxTextBox.Text = String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            Dim dXmin As Double
            Dim dXmax As Double
            Dim dYmin As Double
            Dim dYmax As Double
            ' TryParse rejects text that is not a complete number, such as a lone minus sign,
            ' before any comparison is made.
            If Not Double.TryParse(XMinTextBox.Text, dXmin) OrElse Not Double.TryParse(XMaxTextBox.Text, dXmax) _
            OrElse Not Double.TryParse(YMinTextBox.Text, dYmin) OrElse Not Double.TryParse(YMaxTextBox.Text, dYmax) Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            'Validation des éléments
            If dXmin >= dXmax Or dYmin >= dYmax Then
                Me.MainWizard.labDescription.Text = ResourceLoader.GetString(302158)
                Me.MainWizard.labDescription.ForeColor = Color.Red
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            Else : Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
                Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
            End If
            ' When the unit label equals one particular resource string, coordinates must also lie
            ' within ±180 in X and ±90 in Y; for example, XMax 190 fails.
            If Me.UnitsLabel.Text = ResourceLoader.GetString(302294) Then
                If dXmin < -180 Or dXmax > 180 Or dYmin < -90 Or dYmax > 90 Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.GetString(302309)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else : Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
                Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
            End If
            'Vérifier que les valeurs de distance entre les point sont valides
            If Me.CellXTextBox.Text = vbNullString Then Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
            Dim dCellX As Double
            ' The X spacing must parse and be positive; 0 or a negative value disables Finish
            ' without a message.
            If Not Double.TryParse(Me.CellXTextBox.Text, dCellX) OrElse dCellX <= 0 Then Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
            ' The spacing must be strictly smaller than the extent width: a width of 100 with
            ' spacing 100 fails, while spacing 99.9 passes.
            If Math.Abs(dXmin - dXmax) <= CDbl(Me.CellXTextBox.Text) Then
                Me.MainWizard.labDescription.Text = ResourceLoader.GetString(304549)
                Me.MainWizard.labDescription.ForeColor = Color.Red
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            Else : Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
                Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
            End If
            ' The Y spacing is checked against the height only for the rectangle shape; square and
            ' triangle use the X spacing alone.
            If Me.RectangleOption.Checked = True Then
                If Me.CellYTextBox.Text = vbNullString Then Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
                Dim dCellY As Double
                If Not Double.TryParse(Me.CellYTextBox.Text, dCellY) OrElse dCellY <= 0 Then Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
                If Math.Abs(dYmin - dYmax) <= CDbl(Me.CellYTextBox.Text) Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.GetString(304549)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                Else : Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
                    Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            End If
            'At this point texts are valid
            Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
            Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the spatial reference and extent from the focus map's active view or from the named
    ''' layer's feature class, then resets the output system to the input. An exception stops the
    ''' assignments where it occurs and is not reported.
    ''' </summary>
    Private Sub GetInputGeometry(ByVal strTheme As String)
        'Get a handle on the active Extent
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pMap As IMap
        Dim pDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pDoc.FocusMap
        Try
            ' Compared with the same resource string that the constructor added as the first combo
            ' entry.
            If strTheme = ResourceLoader.GetString(302672) Then  'current Extent
                Me.pSpatialRef = pMap.SpatialReference
                Me.pEnvpInput = CType(pMap, IActiveView).Extent
            Else
                Dim pRenamedFeatureLayer As IFeatureLayer = LayerLookup.GetLayer(strTheme)
                Dim pGeoDatasetInput As IGeoDataset
                Dim pFc As IFeatureClass = pRenamedFeatureLayer.FeatureClass
                pGeoDatasetInput = CType(pFc, IGeoDataset)
                pSpatialRef = pGeoDatasetInput.SpatialReference
                Me.pEnvpInput = pGeoDatasetInput.Extent

            End If
            pSpatialRefOut = pSpatialRef
        Catch ex As Exception
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The Y label, box and button are shown only for rectangles. Angle-button visibility follows
    ''' the system the extent is typed in: output when OutputOption is checked, input otherwise. The
    ''' buttons are hidden for projected systems.
    ''' </summary>
    Private Sub opTriangle_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TriangleOption.Click, SquareOption.Click, RectangleOption.Click
        If Me.RectangleOption.Checked = True Then
            Me.CellXLabel.Visible = True
            Me.CellYLabel.Visible = True
            Me.CellYTextBox.Visible = True
            If Me.OutputOption.Checked = True Then
                If (TypeOf Me.pSpatialRefOut Is IProjectedCoordinateSystem) Then
                    Me.CellXButton.Visible = False : Me.CellYButton.Visible = False
                Else : Me.CellXButton.Visible = True : Me.CellYButton.Visible = True
                End If
            Else
                If (TypeOf Me.pSpatialRef Is IProjectedCoordinateSystem) Then
                    Me.CellXButton.Visible = False : Me.CellYButton.Visible = False
                Else : Me.CellXButton.Visible = True : Me.CellYButton.Visible = True
                End If
            End If
        Else
            Me.CellXLabel.Visible = False
            Me.CellYLabel.Visible = False
            Me.CellYTextBox.Visible = False
            Me.CellYButton.Visible = False
            If Me.OutputOption.Checked = True Then
                If (TypeOf Me.pSpatialRefOut Is IProjectedCoordinateSystem) Then
                    Me.CellXButton.Visible = False
                Else : Me.CellXButton.Visible = True
                End If
            Else
                If (TypeOf Me.pSpatialRef Is IProjectedCoordinateSystem) Then
                    Me.CellXButton.Visible = False
                Else : Me.CellXButton.Visible = True
                End If
            End If
        End If
    End Sub

End Class
End Namespace
