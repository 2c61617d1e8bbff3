' Runs a two-page wizard over the focus map. The first page pairs a polygon layer with an output
' location, and the second pairs a polyline layer with a tolerance. Finish validates both feature
' classes, checks their feature counts and builds the output through
' OutputBuilder.makeEdgeFeatures. It then adds the result to the map and reports the outcome in a
' ResultLogoForm. wzdResultLayer carries the chosen output location from the save dialog to
' Finish. setNextEnabled and setFinishEnabled gate each page's button from the current control
' values.
#Region "Imports"
Imports NorlaTro
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports App
#End Region

Namespace JalneVik
Public Class PerpendicularsWizard

#Region "Variables"
    ''' <summary>
    ''' Filled by AppContext.returnSavePath when the output button is pressed. Finish reads its
    ''' fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private wzdResultLayer As AppContext.DatasetNameInfo
#End Region

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        ' Polygon layers fill cmbLay and polyline layers fill cmbLay1. If either lookup returns
        ' Nothing or an empty collection, the wizard shows sSPGeoWzdLayers, closes and skips the
        ' remaining setup.
        Dim layerNames As New Collection
        Dim Result, i As Integer
        layerNames = LayerLookup.pageLayers(JalneVik.etgLayersType.eFeatPolygon)
        If layerNames Is Nothing Then
            MsgBox(sSPGeoWzdLayers, MsgBoxStyle.OkOnly, sGeoWzdMessages)
            Me.Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            MsgBox(sSPGeoWzdLayers, MsgBoxStyle.OkOnly, sGeoWzdMessages)
            Me.Close()
            Exit Sub
        End If
        For i = 1 To layerNames.Count
            cmbLay.Items.Add(layerNames.Item(i))
        Next

        layerNames = LayerLookup.pageLayers(JalneVik.etgLayersType.eFeatPolyline)
        If layerNames Is Nothing Then
            MsgBox(sSPGeoWzdLayers, MsgBoxStyle.OkOnly, sGeoWzdMessages)
            Me.Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            MsgBox(sSPGeoWzdLayers, MsgBoxStyle.OkOnly, sGeoWzdMessages)
            Me.Close()
            Exit Sub
        End If
        With cmbLay1
            For i = 1 To layerNames.Count
                Result = cmbLay1.Items.Add(layerNames.Item(i))
            Next
        End With

        ' Both pages share one help text, so the description label reads the same whichever page
        ' setFinishEnabled copies it from.
        With Me.FirstPage
            .HelpText = sEdgeFeaturesHelp
        End With
        Me.SecondPage.HelpText = Me.FirstPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 and the wizard's Help button open the same localized help topic, parented to this form's
    ''' window handle.
    ''' </summary>
    Private Sub PerpendicularsWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Dim hWnd As Integer = Me.Handle.ToInt32()
            HelpNative.ShowLocalizedHelp(hWnd, sEdgeFeaturesHtmHelp)
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        Dim hWnd As Integer = Me.Handle.ToInt32()
        HelpNative.ShowLocalizedHelp(hWnd, sEdgeFeaturesHtmHelp)
    End Sub

    ''' <summary>
    ''' Cancel closes only after a Yes answer; No leaves the wizard and its selections as they were.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim Result As MsgBoxResult = MsgBox(sQuitWizard, MsgBoxStyle.Question + MsgBoxStyle.YesNo, sQuit)
        If Result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Finish availability is stored per page, so it is recomputed on arrival at the second page
    ''' from that page's current controls.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal NewPage As WizardPage) Handles MainWizard.OnMoveNext
        If NewPage Is SecondPage Then
            setFinishEnabled()
        End If
    End Sub


    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap

        Try
            Dim sCaption As String = Me.Text
            Dim sLayerName1 As String = cmbLay.Text
            ' The output path is taken before the existence check so the same full name appears in
            ' the red error text.
            Dim sPath_2 As String = wzdResultLayer.fullName
            ' When classReplace is set but namepathExists cannot find the location and base name,
            ' the error is shown in red and txtResult is cleared. The wizard then stays open
            ' without building anything.
            If wzdResultLayer.classReplace Then
                If Not AppContext.namepathExists(wzdResultLayer.locationPath, wzdResultLayer.baseName, wzdResultLayer.locationCategory) Then
                    MainWizard.labDescription.Text = sWizardResultFC1 & " " & wzdResultLayer.fullName & " " & sWizardResultFC2
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            Dim sLayerName2 As String = cmbLay1.Text
            Dim sMinLen As Double
            If Not Me.ToleranceTextBox.Text = String.Empty Then
                sMinLen = Convert.ToDouble(Me.ToleranceTextBox.Text)
            Else
                sMinLen = 0
            End If

            Dim sinLayerFeatClName1 As String = String.Empty
            Dim FormMsg As New ResultLogoForm()
            FormMsg.Text = sCaption
            Dim pResultFC As IFeatureClass = Nothing
            Dim pFeatClass1 As IFeatureClass = (LayerLookup.getLayerByName(sLayerName1)).FeatureClass
            Dim pFeatClass2 As IFeatureClass = (LayerLookup.getLayerByName(sLayerName2)).FeatureClass
            ' sinLayerFeatClName1 serves as the message shown when validation fails. The failure
            ' branch further down tests whether it is still empty.
            If Not KeyTable.EdgeFeaturesValid(pFeatClass1, sinLayerFeatClName1, pFeatClass2) Then
                FormMsg.ResultLabel.Text = sinLayerFeatClName1
                FormMsg.StartPosition = FormStartPosition.Manual
                FormMsg.Left = Me.Left - 20
                FormMsg.Top = Me.Top - 20
                FormMsg.Owner = Me.Owner
                Dim invalidResult As DialogResult = FormMsg.ShowDialog()
                FormMsg.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            Dim sMessage As String = sSpdcWizMsgTitle
            Dim bShow As Boolean = True
            DialogHelper.WriteStatusMessage(sMessage, sCaption, bShow)

            ' Each class's FeatureCount(Nothing) is passed with 100 to featureNumberGreaterThan,
            ' and that result goes to CheckFeatureLimit. If either class fails, the warning is
            ' shown. Whatever the answer, the wizard then clears the status and closes without
            ' building output.
            If Not KeyTable.CheckFeatureLimit(KeyTable.featureNumberGreaterThan(100, pFeatClass1.FeatureCount(Nothing))) Or _
            Not KeyTable.CheckFeatureLimit(KeyTable.featureNumberGreaterThan(100, pFeatClass2.FeatureCount(Nothing))) Then
                Dim yesClic As Boolean = NativeMethods.WzdWarningFeatureNumber(sCaption)
                sMessage = sSpdcWizMsgEnd & ControlChars.CrLf & ControlChars.CrLf
                bShow = True
                DialogHelper.WriteStatusMessage(sMessage, sCaption, bShow)
                DialogHelper.WriteStatusMessage(sSpdcWizMsg2, "", False)
                FormMsg.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            ' A Nothing result sends control to the failure branch. There the result label shows
            ' sWizardCancelled, or the validation text if one was set.
            pResultFC = OutputBuilder.makeEdgeFeatures(pFeatClass1, pFeatClass2, sPath_2, sMinLen)
            If Not pResultFC Is Nothing Then
                ' Only a non-Nothing result is added to the focus map, before the finished message
                ' is written.
                LayerLookup.showLayerName(pResultFC, pMap)
                FormMsg.ResultLabel.Text = sWizardFinished
                sMessage = sSpdcWizMsgEnd & ControlChars.CrLf & ControlChars.CrLf
                bShow = True
                DialogHelper.WriteStatusMessage(sMessage, sCaption, bShow)
                sMessage = sSpdcWizMsg2
                Dim sAdd As String = String.Empty
                bShow = False
                DialogHelper.WriteStatusMessage(sMessage, sAdd, bShow)
            Else
                Dim sMsg As String
                If sinLayerFeatClName1 = String.Empty Then
                    FormMsg.ResultLabel.Text = sWizardCancelled
                Else
                    FormMsg.ResultLabel.Text = sinLayerFeatClName1
                End If
                sMsg = sWzdSavingPath
                bShow = True
                Dim bResult As Boolean = DialogHelper.WriteStatusMessage(sMsg, sCaption, bShow)
                sMsg = sSpdcWizMsg2
                Dim sAdd As String = ""
                bShow = False
                DialogHelper.WriteStatusMessage(sMsg, sAdd, bShow)
            End If
            ' The result form opens modally at the wizard's position and owner. The wizard closes
            ' only after that form is dismissed.
            FormMsg.StartPosition = FormStartPosition.Manual
            FormMsg.Left = Me.Left
            FormMsg.Top = Me.Top
            FormMsg.Owner = Me.Owner
            Dim Result As DialogResult
            Result = FormMsg.ShowDialog()
            FormMsg.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Any exception clears the status line and shows its message, and the wizard stays
            ' open for another attempt.
            DialogHelper.WriteStatusMessage(sSpdcWizMsg2, "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub


    ''' <summary>
    ''' Choosing a polygon layer reveals the output-location controls. Next still stays disabled
    ''' until a path has been chosen.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        setNextEnabled()
    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' A polygon layer must be chosen before an output location can be picked.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(sNoLayer, MsgBoxStyle.OkOnly, sGeoWzdMessages)
            Exit Sub
        End If
        Dim sTitle As String = sEdgeFeaturesResult
        ' A cancelled or failed save dialog empties txtResult, which keeps Next disabled.
        If AppContext.returnSavePath(sTitle, wzdResultLayer, Me) Then
            txtResult.Text = wzdResultLayer.fullName
        Else
            txtResult.Text = String.Empty
        End If
        setNextEnabled()
    End Sub

    ''' <summary>
    ''' Next needs both a polygon layer selection and a non-empty output path.
    ''' </summary>
    Private Sub setNextEnabled()
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Picking the polyline layer computes a default tolerance from the combined extent of both
    ''' layers. It also shows the first layer's spatial reference units beside the tolerance box.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Try
            Dim pGeoDS1 As IGeoDataset
            Dim pGeoDS2 As IGeoDataset
            Dim pTempLay As IFeatureLayer

            With cmbLay
                pTempLay = LayerLookup.getLayerByName(.Text)
            End With

            Dim Featl1 As IFeatureLayer = pTempLay
            Dim FeatCls1 As IFeatureClass = Featl1.FeatureClass
            pGeoDS1 = FeatCls1
            Dim pSpRef1 As ISpatialReference = pGeoDS1.SpatialReference
            Dim pExt As IEnvelope = pGeoDS1.Extent

            ' A polygon class with an empty extent cannot give a tolerance, so the wizard closes.
            If pExt.IsEmpty Then
                Me.Close()
                MsgBox(sNoExtent, MsgBoxStyle.Information, sGeoWzdMessages)
                Exit Sub
            End If

            With cmbLay1
                pTempLay = LayerLookup.getLayerByName(.Text)
            End With
            Dim Featl2 As IFeatureLayer = pTempLay
            ' The polyline layer's extent is read through the layer itself as an IGeoDataset.
            pGeoDS2 = Featl2


            Dim pExt2 As IEnvelope = pGeoDS2.Extent
            If pExt2.IsEmpty Then
                Me.Close()
                Dim Result As MsgBoxResult = MsgBox(sEmptyExtent2, MsgBoxStyle.Information, sGeoWzdMessages)
                Exit Sub
            End If

            Dim pSpRef2 As ISpatialReference = pGeoDS1.SpatialReference
            Dim sTolerance As Double
            ' The second extent is projected into the first layer's spatial reference before the
            ' union. Width and height then share the units shown in UnitsLabel. Union enlarges
            ' pExt in place.
            pExt2.Project(pSpRef1)
            pExt.Union(pExt2)
            ' The tolerance is one fiftieth of the larger side. For example, a union 5000 wide and
            ' 2000 high gives 5000 / 50 = 100.
            If pExt.Width > pExt.Height Then
                sTolerance = pExt.Width / 50
            Else
                sTolerance = pExt.Height / 50
            End If
            Dim sSpRefUnits As String = NativeMethods.getSpRefUnits(pSpRef1)
            ' sFmtDecimals sets how many decimals the proposed tolerance shows. Writing the text
            ' also raises TextChanged, which rechecks Finish.
            ToleranceTextBox.Text = sTolerance.ToString(sFmtDecimals)
            Me.UnitsLabel.Text = sSpRefUnits
            ToleranceTextBox.Visible = True
            labTolerance.Visible = True
            Me.UnitsLabel.Visible = True

            setFinishEnabled()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, sGeoWzdMessages)
        End Try
    End Sub

    Private Sub EdgeTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim sender2 As Windows.Forms.TextBox
        sender2 = CType(sender, Windows.Forms.TextBox)
        ' The result of IsKeyOK becomes Handled, and a True value discards the typed character.
        e.Handled = NativeMethods.IsKeyOK(sender2, e.KeyChar, False)
    End Sub

    Private Sub Tolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToleranceTextBox.TextChanged
        setFinishEnabled()
    End Sub

    ''' <summary>
    ''' Finish needs a polyline layer and a non-empty tolerance. Enabling it also resets the
    ''' description label to the page help text in the normal colour, replacing any red error text
    ''' written by Finish.
    ''' </summary>
    Private Sub setFinishEnabled()
        If cmbLay1.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If ToleranceTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
        Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub

End Class

''' <summary>The layer kinds the wizard lists; LayerLookup reads the geometry from the name.</summary>
Friend Enum etgLayersType
    eFeatPolyline
    eFeatPolygon
End Enum
End Namespace
