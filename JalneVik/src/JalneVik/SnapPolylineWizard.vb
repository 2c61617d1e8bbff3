' A wizard form that takes an input line layer, a snap-to layer, a tolerance and an output feature
' class name, then calls PolygonSnapper.SnapPolylines to write a new feature class and adds it to
' the focus map. The constructor fills both layer combos. The selection and output handlers call
' FinishEnable to gate Next, and the tolerance handlers gate Finish. theOutFileName is set by the
' output button and read by the finish handler. Before snapping, that handler checks overwriting,
' layer compatibility and feature-count limits, then logs the outcome and shows a result form.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports NorlaTro
Imports App
Imports App.ResourceLoader

Namespace JalneVik
Public Class SnapPolylineWizard

    ''' <summary>
    ''' Filled through AppContext.ETSetOutputFileName when the output button is used; on Finish it
    ''' supplies the output path and the overwrite check fields.
    ''' </summary>
    Private theOutFileName As AppContext.DatasetNameInfo

    ''' <summary>
    ''' Each combo gets its own GetLayerList call; if a call returns Nothing or an empty collection,
    ''' a message is shown, Close is called and the rest of the setup is skipped.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim layerNames As New Collection
        Dim layerFilter As String = ""
        layerNames = LayerLookup.GetLayerList(layerFilter)
        If layerNames Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
            Exit Sub
        End If
        ' The VB Collection is 1-based, so indexing runs from 1 to Count.
        For i = 1 To layerNames.Count
            FirstLayerCombo.Items.Add(layerNames(i))
        Next

        layerFilter = ""
        layerNames = LayerLookup.GetLayerList(layerFilter)
        If layerNames Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
            Exit Sub
        End If
        For i = 1 To layerNames.Count
            SecondLayerCombo.Items.Add(layerNames(i))
        Next

        ' Both pages share this text; txtWizard_Lostfocus copies the current page's HelpText back
        ' into the description label once the tolerance is valid.
        ResultPage.HelpText = "The result is a new feature class and won't change the original features."
        OptionsPage.HelpText = ResultPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub SnapPolylineWizard_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
        Dim eventKeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case eventKeyCode
            Case System.Windows.Forms.Keys.F1
                Call HelpNative.ShowHtmlHelpTopic(Me.Handle.ToInt32, ReadResString(6041))
        End Select
    End Sub
    Private Sub MainWizard_funHelpClick() Handles MainWizard.HelpClick
        Call HelpNative.ShowHtmlHelpTopic(Me.Handle.ToInt32, ReadResString(6041))
    End Sub
    ''' <summary>
    ''' Only a Yes answer closes the wizard; No leaves all entries as they are.
    ''' </summary>
    Private Sub MainWizard_funCancelClick() Handles MainWizard.CancelClick
        Dim Caption As String = ReadResString(831)
        Dim Msg2 As String = ReadResString(825)
        Dim Response As MsgBoxResult
        Response = MsgBox(Msg2, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Caption)
        If Response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Leaving the options page re-runs the tolerance check, so Finish reflects the text currently
    ''' in the box.
    ''' </summary>
    Private Sub MainWizard_funStepMoveNext(ByVal theCurPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If theCurPage Is Me.OptionsPage Then
            Me.txtWizard_Lostfocus()
        End If
    End Sub

    Private Sub MainWizard_funFinishButtonClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = AppContext.MxApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Try
            Dim strTitle As String = Me.Text
            Dim InputFtrName As String = FirstLayerCombo.Text
            Dim SnapFtrName As String = SecondLayerCombo.Text
            Dim SnapDistance As Double = Convert.ToDouble(ToleranceText.Text)
            Dim outputfile As String = theOutFileName.fullName


            ' When the chosen output replaces an existing class, bPureFileNameOrg must succeed;
            ' otherwise the description turns red, the output box is cleared and nothing is
            ' written.
            If theOutFileName.classReplace Then
                If Not AppContext.bPureFileNameOrg(theOutFileName.locationPath, theOutFileName.baseName, theOutFileName.locationCategory) Then
                    Me.MainWizard.labDescription.Text = ReadResString(6031) & theOutFileName.fullName & ReadResString(6032)
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            'option1
            Dim Option1 As Boolean
            Dim Option1_Text As String

            ' InsertOption gives (True, "END"), VerticesOption gives (False, "END"), and neither
            ' checked gives (False, "EDGE_END").
            If InsertOption.Checked Then
                Option1 = True
                Option1_Text = "END"
            ElseIf VerticesOption.Checked Then
                Option1 = False
                Option1_Text = "END"
            Else
                Option1 = False
                Option1_Text = "EDGE_END"
            End If
            'option2
            Dim Option2_End As Boolean
            Dim Option2_Vertex As Boolean

            ' VertexOption gives End=True/Vertex=False, EdgeOption gives End=False/Vertex=True,
            ' and neither checked sets both flags True.
            If VertexOption.Checked Then
                Option2_End = True
                Option2_Vertex = False
            ElseIf EdgeOption.Checked Then
                Option2_End = False
                Option2_Vertex = True
            Else
                Option2_End = True
                Option2_Vertex = True
            End If

            Dim Msg As String = String.Empty

            ' The same result form serves the compatibility failure, the success and the
            ' snap-failure outcomes.
            Dim frm As New ResultLogoForm

            frm.Text = strTitle
            Dim SnapZ As Boolean = Me.SnapZCheck.Checked


            Dim theNewFtr As IFeatureClass = Nothing

            ' Layers are looked up by the text shown in each combo.
            Dim pInLayer As IFeatureLayer = LayerLookup.GetLayerFromList(InputFtrName)
            Dim pInFtr As IFeatureClass = pInLayer.FeatureClass
            Dim pSnapToLayer As IFeatureLayer = LayerLookup.GetLayerFromList(SnapFtrName)
            Dim pSnapToFtr As IFeatureClass = pSnapToLayer.FeatureClass

            ' On failure the result form is placed 20 pixels up and left of the wizard, shown
            ' modally, and the wizard then closes. Msg is the same variable tested later when the
            ' snap returns Nothing.
            If Not KeyTable.CheckTwoFeatureClasses(pInFtr, Msg, pSnapToFtr) Then
                frm.ResultLabel.Text = Msg
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Owner
                Dim result As DialogResult = frm.ShowDialog
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'creating log file
            Dim txt As String = ReadResString(6024)

            DialogHelper.WriteLogFile(txt, strTitle, True)

            ' Limit code 100 is checked against the feature count of each class; Or evaluates both
            ' counts, and either failing stops the run after the limit message and log entries.
            If Not KeyTable.IsLimitAllowed(KeyTable.GetLimitCode(100, pInFtr.FeatureCount(Nothing))) Or Not KeyTable.IsLimitAllowed(KeyTable.GetLimitCode(100, pSnapToFtr.FeatureCount(Nothing))) Then
                NativeMethods.ShowLimitMessage(strTitle)
                txt = ReadResString(6024)
                DialogHelper.WriteLogFile(txt, strTitle, True)
                DialogHelper.WriteLogFile(ReadResString(558), "", False)
                frm.Dispose()
                Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Writes the snapped copy to outputfile; the two input classes are passed, not
            ' modified.
            theNewFtr = PolygonSnapper.SnapPolylines(pInFtr, pSnapToFtr, outputfile, SnapDistance, Option2_End, Option2_Vertex, Option1, Option1_Text, SnapZ)

            ' The new layer goes into the focus map captured at the start of this handler.
            If Not theNewFtr Is Nothing Then
                LayerLookup.AddLayerFromFeatureClass(theNewFtr, pMap)
                frm.ResultLabel.Text = ReadResString(6012)
                txt = ReadResString(6024)
                DialogHelper.WriteLogFile(txt, strTitle, True)
                txt = ReadResString(558)
                DialogHelper.WriteLogFile(txt, "", False)

            Else
                ' With no message text available, a generic resource string is shown instead.
                If Msg = String.Empty Then
                    frm.ResultLabel.Text = ReadResString(3079)
                Else
                    frm.ResultLabel.Text = Msg
                End If


                txt = ReadResString(556)
                DialogHelper.WriteLogFile(txt, strTitle, True)
                txt = ReadResString(558)
                DialogHelper.WriteLogFile(txt, "", False)
            End If

            ' The final result form is placed at the wizard's own position, unlike the offset used
            ' for the compatibility failure.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Owner
            frm.ShowDialog()
            frm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            DialogHelper.WriteLogFile(ReadResString(558), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' This runs on every exit path, including the early Exit Sub returns above.
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Reads the map units from the input layer's spatial reference for UnitsLabel. SnapZ is shown
    ''' only when CheckIsMulti is true for both classes. If the second combo has no layer yet, the
    ''' lookup can return Nothing and SnapZ is hidden and unchecked.
    ''' </summary>
    Private Sub FirstLayerCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstLayerCombo.SelectedIndexChanged
        Dim pOutputFtrSet As IFeatureClass
        Dim pFLOutput As IFeatureLayer
        Dim pGeoDs As IGeoDataset
        Dim pSpatialReference As ISpatialReference
        Dim sUnits As String

        Dim pFeatureLayer1 As IFeatureLayer

        pFLOutput = LayerLookup.GetLayerFromList(FirstLayerCombo.Text)
        pOutputFtrSet = pFLOutput.FeatureClass
        pGeoDs = pOutputFtrSet
        pSpatialReference = pGeoDs.SpatialReference
        sUnits = NativeMethods.GetSpatialUnit(pSpatialReference)

        pFeatureLayer1 = LayerLookup.GetLayerFromList(SecondLayerCombo.Text)

        Dim iIsMulti2 As Boolean

        If Not pFeatureLayer1 Is Nothing Then
            Dim pFtrSet1 As IFeatureClass = pFeatureLayer1.FeatureClass
            iIsMulti2 = NativeMethods.CheckIsMulti(pFtrSet1)
            If iIsMulti2 Then
                If NativeMethods.CheckIsMulti(pOutputFtrSet) Then
                    SnapZCheck.Visible = True
                Else
                    SnapZCheck.Checked = False
                    SnapZCheck.Visible = False
                End If
            Else
                SnapZCheck.Checked = False
                SnapZCheck.Visible = False
            End If
        Else
            SnapZCheck.Checked = False
            SnapZCheck.Visible = False
        End If

        UnitsLabel.Text = sUnits
        ' Choosing the input layer reveals the snap-to and output controls.
        SecondLayerLabel.Visible = True
        SecondLayerCombo.Visible = True
        ResultLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Call FinishEnable()

    End Sub
    ''' <summary>
    ''' Applies the same SnapZ rule as the input-layer handler, so the check box follows whichever
    ''' combo changed last.
    ''' </summary>
    Private Sub SecondLayerCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondLayerCombo.SelectedIndexChanged

        Dim pFtrSet As IFeatureClass
        Dim pFtrSet1 As IFeatureClass
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureLayer1 As IFeatureLayer

        pFeatureLayer1 = LayerLookup.GetLayerFromList(SecondLayerCombo.Text)
        pFtrSet = pFeatureLayer1.FeatureClass
        pFeatureLayer = LayerLookup.GetLayerFromList(FirstLayerCombo.Text)
        pFtrSet1 = pFeatureLayer.FeatureClass
        If NativeMethods.CheckIsMulti(pFtrSet1) Then
            If NativeMethods.CheckIsMulti(pFtrSet) Then
                SnapZCheck.Visible = True
            Else
                SnapZCheck.Checked = False
                SnapZCheck.Visible = False
            End If
        Else
            SnapZCheck.Checked = False
            SnapZCheck.Visible = False
        End If

        Call FinishEnable()

    End Sub

    ''' <summary>
    ''' An input layer must be chosen before an output name can be picked.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'set saved file
        If FirstLayerCombo.SelectedIndex < 0 Then
            Dim caption As String = ReadResString(1031)
            Dim Msg As String = ReadResString(1049)
            MsgBox(Msg, MsgBoxStyle.OkOnly, caption)
            Exit Sub
        End If

        Dim strFilter As String = ETfilterShpName

        ' A cancelled or failed choice clears the box, which disables Next through FinishEnable.
        If AppContext.ETSetOutputFileName(strFilter, theOutFileName, Me) Then
            txtResult.Text = theOutFileName.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call FinishEnable()

    End Sub

    ''' <summary>
    ''' Gates the Next button rather than Finish: it is enabled only when both combos have a
    ''' selection and the output box is non-empty.
    ''' </summary>
    Private Sub FinishEnable()
        If Me.FirstLayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf SecondLayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If


    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the character, so IsKeyRejected decides which keys reach the
    ''' tolerance box.
    ''' </summary>
    Private Sub ToleranceText_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceText.KeyPress
        Dim eventTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.IsKeyRejected(eventTextBox, KeyChar, False)
    End Sub

    Private Sub ToleranceText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToleranceText.TextChanged
        txtWizard_Lostfocus()
    End Sub
    ''' <summary>
    ''' Finish is enabled only for a non-empty, parsable, non-zero tolerance. For example, "0" and
    ''' "0.0" parse to 0 and keep Finish off, while "2.5" enables it.
    ''' </summary>
    Private Sub txtWizard_Lostfocus()
        If ToleranceText.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' A zero tolerance, or text that does not parse, disables Finish, the same as an empty box.
        Dim dTolerance As Double
        If Not Double.TryParse(ToleranceText.Text, dTolerance) OrElse dTolerance = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Restores the page help text in the normal colour, replacing any red overwrite warning
        ' set on Finish.
        Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
        Me.MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
