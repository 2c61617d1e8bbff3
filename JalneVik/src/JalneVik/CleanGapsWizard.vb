' Builds a gap-cleaned copy of a polygon feature layer chosen from the loaded layers, writes it to
' a user-chosen output location and adds it to the focus map. The constructor fills the layer
' combo. Choosing a layer seeds the tolerance box and its units. The browse button fills
' pWizParams with the output target, and reachFuzzy enables Next only once both a layer and an
' output are set. FuzzyCheck re-validates the tolerance to enable or disable Finish. Finish checks
' the input class and the feature limit, runs one of two builders depending on CleanCheckBox, and
' shows the outcome in a ResultLogoForm before closing.
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class CleanGapsWizard
#Region "Class Data"

    ''' <summary>
    ''' Output dataset description filled by the browse button; Finish reads its full name, replace
    ''' flag, location path, base name and category from it.
    ''' </summary>
    Private pWizParams As AppContext.DatasetNameInfo
    ''' <summary>
    ''' Default tolerance read from the selected layer, refreshed on each selection change.
    ''' </summary>
    Private pFuzzy As Double
#End Region

    Sub New()
        ' Pending window messages are processed before the controls are built.
        Application.DoEvents()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Dim pColl As Collection = New Collection
        ' A missing collection and an empty one are treated alike: the user is told and the wizard
        ' closes before any items are added.
        pColl = LayerLookup.getALLFeatureLayers(ResourceLoader.GetString(9171))
        If pColl Is Nothing Then
            MsgBox("There are NO feature layers loaded !!!", MsgBoxStyle.OkOnly, "Clean Gaps")
            Me.Close()
            Exit Sub
        End If
        If pColl.Count = 0 Then
            MsgBox("There are NO feature layers loaded !!!", MsgBoxStyle.OkOnly, "Clean Gaps")
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs 1 to Count inclusive.
        For i = 1 To pColl.Count
            Me.cmbLay.Items.Add(pColl.Item(i))
        Next
        ResultPage.HelpText = "Please choose the polygon layer which has gaps to be cleaned and the output layer name !"
    End Sub

#Region "CleanGapsWizard Events"

    Private Sub CleanGaps_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                HelpNative.ShowHTMLHelp(Me.Handle.ToInt32, ResourceLoader.GetString(276608))
                Exit Sub
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles WizardControl.HelpClick
        HelpNative.ShowHTMLHelp(Me.Handle.ToInt32, ResourceLoader.GetString(276608))
    End Sub

    Private Sub CleanGapsWizard_CancelClick() Handles WizardControl.CancelClick
        ' The wizard closes only on a Yes answer; No leaves every entered value in place.
        If MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.GetString(203440)) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Validation runs on entering the tolerance page, so Finish reflects the current text even if
    ''' it has not been edited since the layer was chosen.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
        If NextPage Is Me.FuzzyPage Then
            FuzzyCheck()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles WizardControl.FinishClick
        Dim mxApp As ESRI.ArcGIS.Framework.IApplication = AppContext.MxApplication

        Dim mxDoc As IMxDocument = mxApp.Document
        Dim mMap As IMap = mxDoc.FocusMap
        Try
            Dim myWizText As String = Me.Text

            Dim pLayName As String = Me.cmbLay.Text
            Dim pFLayer As IFeatureLayer = LayerLookup.getFeatureLayerFromName(pLayName)
            Dim pFClass As IFeatureClass = pFLayer.FeatureClass

            Dim fullName As String = pWizParams.fullName
            ' When an existing target is being replaced, it must still exist. If it does not, the
            ' error is shown in red and the output text is cleared so the user has to browse
            ' again.
            If pWizParams.classReplace Then
                If Not AppContext.folderExistsOrLayExists(pWizParams.locationPath, pWizParams.baseName, pWizParams.locationCategory) Then
                    Me.WizardControl.labDescription.Text = ResourceLoader.GetString(203465) & pWizParams.fullName & ResourceLoader.GetString(203500)
                    Me.WizardControl.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' The box holds the layer default formatted as "#,##0.00##########", so 1234.5 arrives as
            ' "1,234.50" and CDbl reads it by the current culture's separators.
            Dim pFuzzyTol As Double = CDbl(FuzzyTextBox.Text)
            Dim bTest As Boolean = CleanCheckBox.Checked
            Dim bUncheck As Boolean
            If bTest = True Then
                bUncheck = True
            Else
                bUncheck = False
            End If
            Dim pFRes As IFeatureClass
            Dim sMess As String = String.Empty

            Dim myWiz As ResultLogoForm = New ResultLogoForm()
            myWiz.Text = myWizText
            ' If the input class fails its check, the reason is shown in a result form offset 20
            ' pixels up and left of the wizard, and the wizard closes without building anything.
            If Not KeyTable.checkInputClass(pFClass, sMess, Nothing) Then
                myWiz.ResultLabel.Text = sMess
                myWiz.StartPosition = FormStartPosition.Manual
                myWiz.Left = Me.Left - 20
                myWiz.Top = Me.Top - 20
                myWiz.Owner = Me.Owner
                myWiz.ShowDialog()
                myWiz.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' A status message is raised here. Each later exit, including the exception handler,
            ' replaces it with a completion or failure message and then calls it again with False.
            DialogHelper.setDisplayMessage(ResourceLoader.GetString(155480), myWizText, True)
            ' The limit is derived from 100 and the class's total feature count (no filter); if it
            ' is exceeded the limit message is shown and the wizard closes.
            If Not KeyTable.isWithinLimit(KeyTable.getFeatureLimit(100, pFClass.FeatureCount(Nothing))) Then
                Dim bRes As Boolean = NativeMethods.showLimitMessage(myWizText)
                DialogHelper.setDisplayMessage(ResourceLoader.GetString(54127), myWizText, True)
                DialogHelper.setDisplayMessage(ResourceLoader.GetString(54036), "", False)
                myWiz.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' With the box checked, FeatureMerger builds the class without returning a message.
            ' Otherwise AppPaths builds it and may put an explanation in sMess.
            If bUncheck Then
                pFRes = FeatureMerger.getCleanGapsfClassOnly(pFClass, fullName, pFuzzyTol)
            Else
                pFRes = AppPaths.getCleanGapsfClass(pFClass, fullName, pFuzzyTol, sMess)
            End If

            ' A Nothing result means failure: any message the builder gave is shown, otherwise a
            ' generic failure text.
            If Not pFRes Is Nothing Then
                LayerLookup.addLayerFromClassObject(pFRes, mMap)

                myWiz.ResultLabel.Text = ResourceLoader.GetString(137087)
                DialogHelper.setDisplayMessage(ResourceLoader.GetString(54127), myWizText, True)
                DialogHelper.setDisplayMessage(ResourceLoader.GetString(54036), "", False)
            Else
                If sMess = String.Empty Then
                    myWiz.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    myWiz.ResultLabel.Text = sMess
                End If

                DialogHelper.setDisplayMessage(ResourceLoader.GetString(54021), myWizText, True)
                DialogHelper.setDisplayMessage(ResourceLoader.GetString(54036), "", False)
            End If

            ' The result form opens modally at the wizard's own position; the wizard closes only
            ' after it is dismissed.
            myWiz.StartPosition = FormStartPosition.Manual
            myWiz.Left = Me.Left
            myWiz.Top = Me.Top
            myWiz.Owner = Me.Owner
            Dim myRes As DialogResult = myWiz.ShowDialog
            myWiz.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception is reported and the status display reset, but the wizard stays open so
            ' the user can adjust and retry.
            DialogHelper.setDisplayMessage(ResourceLoader.GetString(54021), Me.Text, True)
            DialogHelper.setDisplayMessage(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Setting the tolerance text below raises TextChanged, so FuzzyCheck runs for the new layer
    ''' before reachFuzzy updates Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatClass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference2

        pFeatureLayer = LayerLookup.getFeatureLayerFromName(Me.cmbLay.Text)
        pFeatClass = pFeatureLayer.FeatureClass

        pFuzzy = NativeMethods.getFuzzyFactorForFClass(pFeatClass)
        ' The format keeps at least two and at most twelve decimals: 0.5 shows as "0.50", 0.001 as
        ' "0.001", and 0.0000000000001 rounds to "0.00".
        Me.FuzzyTextBox.Text = pFuzzy.ToString("#,##0.00##########")

        pGeoDataset = pFeatClass
        pSpatRef = pGeoDataset.SpatialReference
        FuzzyUnitsLabel.Text = NativeMethods.GetSpatRefUnits(pSpatRef)

        reachFuzzy()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Browsing needs a selected layer; without one only a message is shown and nothing
        ' changes.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        ' A cancelled or failed browse clears the output text, which makes reachFuzzy disable
        ' Next.
        If AppContext.browseResultShape(ResourceLoader.GetString(203880), pWizParams, Me) Then
            txtResult.Text = pWizParams.fullName
        Else
            txtResult.Text = String.Empty
        End If
        reachFuzzy()
    End Sub

    ''' <summary>
    ''' Finish is always switched off here; it is re-enabled only by FuzzyCheck. Next is enabled
    ''' only when both a layer and an output name are present.
    ''' </summary>
    Private Sub reachFuzzy()
        WizardControl.CurrentPage.FinishEnabled = False

        If cmbLay.SelectedIndex < 0 Then
            Me.WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.WizardControl.CurrentPage.NextEnabled = True
    End Sub
#End Region

#Region "Local Functions"

    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FuzzyTextBox.KeyPress
        ' Setting Handled to True discards the key, so rejected characters never reach the box.
        e.Handled = NativeMethods.getNumbersOnlyState(CType(sender, TextBox), e.KeyChar, False) 'allow only numbers...
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuzzyTextBox.TextChanged
        FuzzyCheck()
    End Sub

    ''' <summary>
    ''' Restores the selected layer's default tolerance; with no layer selected it only re-runs
    ''' validation.
    ''' </summary>
    Private Sub btnFuzzyReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuzzyResetButton.Click
        If Me.cmbLay.SelectedIndex <> -1 Then
            Dim dFuzzy As Double
            Dim pFeatClass As IFeatureClass
            Dim pFeatureLayer As IFeatureLayer

            pFeatureLayer = LayerLookup.getFeatureLayerFromName(Me.cmbLay.Text)
            pFeatClass = pFeatureLayer.FeatureClass

            dFuzzy = NativeMethods.getFuzzyFactorForFClass(pFeatClass)
            Me.FuzzyTextBox.Text = dFuzzy.ToString("#,##0.00##########")
        End If

        FuzzyCheck()
    End Sub

    ''' <summary>
    ''' Validation runs only when a layer is selected. A pass with a message shows it in red as a
    ''' warning but still enables Finish. A failure shows the message in red and disables Finish. A
    ''' pass without a message restores the page's help text.
    ''' </summary>
    Private Sub FuzzyCheck()
        Dim sMess As String = String.Empty

        If Me.cmbLay.SelectedIndex <> -1 Then
            If AppContext.validateParamsForOpeartion(Me.cmbLay.Text, Me.FuzzyTextBox.Text, sMess) Then
                If sMess.Length > 0 Then
                    WizardControl.labDescription.Text = sMess
                    WizardControl.labDescription.ForeColor = Color.Red
                Else
                    WizardControl.labDescription.Text = WizardControl.CurrentPage.HelpText
                    WizardControl.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                WizardControl.labDescription.Text = sMess
                WizardControl.labDescription.ForeColor = Color.Red
                Me.WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Me.WizardControl.CurrentPage.FinishEnabled = True
    End Sub

#End Region

End Class
End Namespace
