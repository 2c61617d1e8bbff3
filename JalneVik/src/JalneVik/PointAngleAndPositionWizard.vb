' Runs a two-page wizard: the first page picks a source layer and an output feature class, and the
' second picks a target layer and a search tolerance. Finish passes both layers' feature classes,
' the output name and the tolerance to OutputBuilder.PointAngleAndPosition and adds any result to
' the focus map. CheckNext decides whether Next is enabled and CheckNext2 decides whether Finish
' is enabled, and each selection or text change reruns the matching check. Choosing a target layer
' fills in a default tolerance from the combined extent of both layers. Finish reads the fc_name
' field, which only the output picker fills.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App
Namespace JalneVik
Public Class PointAngleAndPositionWizard
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button; other keys are ignored here.
    ''' </summary>
    Private Sub KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(266605))
        End Select
    End Sub
    ''' <summary>
    ''' Both drop-downs are filled from LayerLookup.GetLayerNames. If either lookup returns Nothing
    ''' or an empty collection, a message is shown and the form is closed from inside the
    ''' constructor. A failure on the first lookup leaves the target drop-down unfilled.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'load layers to drop down boxes
        Dim c As Integer
        Dim col As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        'populate drop downs with layers
        col = LayerLookup.GetLayerNames(ResourceLoader.ane(16459))
        If col Is Nothing Then
            Dim msgAns As MsgBoxResult
            msgAns = MsgBox(ResourceLoader.ane(203921), _
            MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        ElseIf col.Count = 0 Then
            Dim msgAns As MsgBoxResult
            msgAns = MsgBox(ResourceLoader.ane(203921), _
            MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For c = 1 To col.Count
            LayerComboBox.Items.Add(col.Item(c))
        Next c

        col = LayerLookup.GetLayerNames(ResourceLoader.ane(9338))
        If col Is Nothing Then
            MsgBox(ResourceLoader.ane(203921), _
            MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        ElseIf col.Count = 0 Then
            MsgBox(ResourceLoader.ane(203921), _
            MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        For c = 1 To col.Count
            TargetLayerComboBox.Items.Add(col.Item(c))
        Next c
        ' Both pages share one help text, which CheckNext2 copies back into the description label
        ' to clear an earlier error.
        PageOne.HelpText = ResourceLoader.ane(266656)
        PageTwo.HelpText = PageOne.HelpText
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(266605))
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the wizard; No keeps every input as it was.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim msgAns As MsgBoxResult

        msgAns = MsgBox(ResourceLoader.ane(203355), MsgBoxStyle.YesNo Or _
            MsgBoxStyle.Question, ResourceLoader.ane(203440))

        If msgAns = MsgBoxResult.Yes Then Me.Close()
    End Sub
    ''' <summary>
    ''' Finish is checked again when moving onto the second page, because the target layer and
    ''' tolerance keep their values between visits.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal e As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If Not e Is PageTwo Then Return

        CheckNext2()
    End Sub
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        'begin work
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument, pMap As ESRI.ArcGIS.Carto.IMap, _
        pApp As ESRI.ArcGIS.Framework.IApplication

        pApp = App.AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim batchTitle As String, snap_point As String
        Dim snap_point1 As String, toler As Double, result_shape As String
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        Dim pFeatureLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
        Try
            'set result_shape as textbox path
            batchTitle = Me.Text
            snap_point = LayerComboBox.Text
            snap_point1 = TargetLayerComboBox.Text
            ' Text that is not a number throws here, and the Catch below ends Finish with its
            ' message.
            toler = Convert.ToDouble(ToleranceTextBox.Text)
            ' fullName is what the picker put in txtResult; the location, base name and category
            ' parts are used only when an existing class is replaced.
            result_shape = fc_name.fullName
            ' Only when classReplace is set must DeleteExistingClass return True. Otherwise the error is shown in
            ' red in the wizard description and the form stays open so the user can choose again.
            If fc_name.classReplace = True Then
                'check path exists
                If App.AppContext.DeleteExistingClass(fc_name.locationPath, _
                    fc_name.baseName, fc_name.locationCategory) = False Then
                    MainWizard.labDescription.Text = ResourceLoader.ane(203465) & _
                        fc_name.fullName & ResourceLoader.ane(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            'report possible missing layer
            Dim strMissLay As String, formDMsg As ResultLogoForm
            strMissLay = String.Empty
            formDMsg = New ResultLogoForm()
            formDMsg.Text = batchTitle
            Dim pResultFC As IFeatureClass = Nothing
            'check for missing layers
            Dim pFeatureClass, pFeatureClass1 As IFeatureClass
            ' Layers are looked up by the text shown in each combo box, and their feature classes
            ' feed every later check and the build itself.
            pFeatureLayer = LayerLookup.GrabLayer(snap_point)
            pFeatureClass = pFeatureLayer.FeatureClass

            pFeatureLayer1 = LayerLookup.GrabLayer(snap_point1)
            pFeatureClass1 = pFeatureLayer1.FeatureClass
            ' When KeyTable.ew returns False, the text it placed in strMissLay is shown in the
            ' result form, placed 20 pixels up and left of the wizard. The wizard then closes
            ' without building any output.
            If KeyTable.ew(pFeatureClass, strMissLay, pFeatureClass1) = False Then
                formDMsg.ResultLabel.Text = strMissLay
                formDMsg.StartPosition = FormStartPosition.Manual
                formDMsg.Left = Me.Left - 20
                formDMsg.Top = Me.Top - 20
                formDMsg.Owner = Me.Owner
                formDMsg.ShowDialog()
                formDMsg.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim bStopEdit As Boolean

            DialogHelper.ShowMessage(ResourceLoader.ane(155480), batchTitle, True)

            ' Or evaluates both sides, so both layers' feature counts go through KeyTable.fc with
            ' 100 and then KeyTable.gc even when the first check already fails. Any False result
            ' stops the run after NativeMethods.ht.
            If KeyTable.gc(KeyTable.fc(100, pFeatureClass.FeatureCount(Nothing))) = False _
                Or KeyTable.gc(KeyTable.fc(100, pFeatureClass1.FeatureCount(Nothing))) = False Then
                bStopEdit = NativeMethods.ht(batchTitle)
                DialogHelper.ShowMessage(ResourceLoader.ane(54127), batchTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                formDMsg.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            'call module to process
            pResultFC = OutputBuilder.PointAngleAndPosition(pFeatureClass, pFeatureClass1, result_shape, toler)
            If Not pResultFC Is Nothing Then
                'add result layer to map
                LayerLookup.AddFeatureClassToMap(pResultFC, pMap)
                formDMsg.ResultLabel.Text = ResourceLoader.ane(137087)
                DialogHelper.ShowMessage(ResourceLoader.ane(54127), batchTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            Else
                'report possible missing layer
                If strMissLay = String.Empty Then
                    formDMsg.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    formDMsg.ResultLabel.Text = strMissLay
                End If
                DialogHelper.ShowMessage(ResourceLoader.ane(54021), batchTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            End If
            ' The result form opens modally at the wizard's position with the wizard's owner, and
            ' the wizard closes once it is dismissed.
            formDMsg.StartPosition = FormStartPosition.Manual
            formDMsg.Left = Me.Left
            formDMsg.Top = Me.Top
            formDMsg.Owner = Me.Owner
            formDMsg.ShowDialog()
            formDMsg.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On any exception the status message is closed with the same empty-title call the
            ' other branches use, and the wizard stays open.
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        ' The output picker and its controls become visible only after a source layer has been
        ' chosen.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        Source1Label.Visible = True
        CheckNext()
    End Sub

    ''' <summary>
    ''' This is filled by SelectOutputClass in cmdResultShape_Click. Next is only enabled while txtResult holds
    ''' its fullName, so Finish reads a chosen name.
    ''' </summary>
    Private fc_name As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' An output class can only be chosen after a source layer, so the order of the first page's
    ''' inputs is enforced here.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        If LayerComboBox.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
            Exit Sub
        End If
        ' A cancelled or failed pick clears txtResult, which makes CheckNext disable Next even if
        ' an earlier pick had succeeded.
        If App.AppContext.SelectOutputClass(ResourceLoader.ane(203880), fc_name, Me) = True Then
            txtResult.Text = fc_name.fullName
        Else
            txtResult.Text = String.Empty
        End If

        'do not allow next if no layer has been selected
        CheckNext()
    End Sub
    ''' <summary>
    ''' Next needs both a selected source layer and a non-empty output name. With no source layer,
    ''' the output text is not checked at all.
    ''' </summary>
    Private Sub CheckNext()

        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub
    Private Sub cmbLay1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TargetLayerComboBox.SelectedIndexChanged
        ' Any exception here is shown in a message box. The tolerance controls then keep their previous state
        ' and CheckNext2 is not run again.
        Try
            Dim pGeoDataset As IGeoDataset, pGeoDataset1 As IGeoDataset
            Dim pFeatLyr As IFeatureLayer, pFeatLyr1 As IFeatureLayer
            Dim ipFeatClass As IFeatureClass
            Dim ipEnvelope, ipEnv1 As IEnvelope
            Dim dTolerance As Double
            Dim pSpatialReferenceOrig As ISpatialReference
            Dim pSpatialReference As ISpatialReference
            Dim sUnits As String

            ' The source layer's spatial reference is the frame for the extent, the tolerance and
            ' the units label.
            pFeatLyr = LayerLookup.GrabLayer(LayerComboBox.Text)
            ipFeatClass = pFeatLyr.FeatureClass


            pGeoDataset = ipFeatClass
            pSpatialReference = pGeoDataset.SpatialReference
            ipEnvelope = pGeoDataset.Extent
            'make sure an extent is not empty
            If ipEnvelope.IsEmpty = True Then
                Me.Close()
                MsgBox(ResourceLoader.ane(207483), MsgBoxStyle.Information, ResourceLoader.ane(148))
                Exit Sub
            End If

            pFeatLyr1 = LayerLookup.GrabLayer(TargetLayerComboBox.Text)

            ' For the target, the layer itself rather than its feature class is used as the
            ' geodataset whose extent is read.
            pGeoDataset1 = pFeatLyr1
            ipEnv1 = pGeoDataset1.Extent
            'make sure an extent is not empty
            If ipEnv1.IsEmpty = True Then
                Me.Close()
                MsgBox(ResourceLoader.ane(207554), MsgBoxStyle.Information, ResourceLoader.ane(148))
                Exit Sub
            End If
            pSpatialReferenceOrig = pGeoDataset.SpatialReference
            ' The target extent is projected into the source's spatial reference before the union,
            ' so both extents are measured in the same units.
            ipEnv1.Project(pSpatialReference)
            ipEnvelope.Union(ipEnv1)
            ' The default tolerance is one fiftieth of the longer side of the union. For example,
            ' a union of 1000 by 400 gives 1000 / 50 = 20.
            If ipEnvelope.Width > ipEnvelope.Height Then
                dTolerance = ipEnvelope.Width / 50
            Else
                dTolerance = ipEnvelope.Height / 50
            End If
            sUnits = NativeMethods.GetUnits(pSpatialReference)
            ' The "#.#" format keeps at most one decimal, so 24.68 shows as "24.7". A value that
            ' rounds to zero shows as an empty string, which leaves Finish disabled.
            ToleranceTextBox.Text = dTolerance.ToString("#.#")
            UnitsLabel.Text = sUnits
            ToleranceTextBox.Visible = True
            labTolerance.Visible = True
            UnitsLabel.Visible = True
            CheckNext2()
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ResourceLoader.ane(148))
        End Try
    End Sub
    Private Sub txtTolerance_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim txtBx1 As TextBox
        txtBx1 = DirectCast(sender, TextBox)
        ' Setting Handled to True drops the keystroke, so FilterNumericKey's result decides which characters
        ' reach the tolerance box.
        e.Handled = NativeMethods.FilterNumericKey(txtBx1, e.KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As System.Object, e As System.EventArgs) Handles ToleranceTextBox.TextChanged
        ' Clearing the tolerance box disables Finish straight away through CheckNext2.
        CheckNext2()
    End Sub

    ''' <summary>
    ''' Finish needs a selected target layer and a non-empty tolerance. Passing both checks also
    ''' resets the description to the page help in the normal text color, which removes the red
    ''' replace error that Finish may have set.
    ''' </summary>
    Private Sub CheckNext2()

        If TargetLayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If ToleranceTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = SystemColors.ControlText
            MainWizard.CurrentPage.FinishEnabled = True
        End If

    End Sub

End Class
End Namespace
