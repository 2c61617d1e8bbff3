' A two-page wizard collects a start layer, a second point layer, an output dataset, a cut-off
' distance and a spatial reference. It passes them to BufferBuilder.Generate and adds the
' resulting feature class to the focus map. The constructor fills cmbLay from LayerLookup. Picking
' a start layer refills cmbLay1 and seeds m_Srs from that layer's spatial reference, and the save
' dialog fills m_SaveFeatureClassInfo, which Finish reads. LayerPage_QueryStatus gates Next and
' DistancePage_QueryStatus gates Finish; the handlers that change their inputs re-run them.
Imports App
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework

Namespace JalneVik
Public Class SpiderDiagramWizard

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim p_Collection As New Collection

        ' The new Collection is replaced by the lookup result, so a Nothing result and an empty
        ' result both end in the same message and Close.
        p_Collection = LayerLookup.GetLayerByTypeNoSelection(ResourceLoader.GetString(16459))

        If p_Collection Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            ' Exit Sub keeps the list and help text from being filled once Close has been called.
            Close()
            Exit Sub
        End If

        If p_Collection.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To p_Collection.Count
            cmbLay.Items.Add(p_Collection(i))
        Next

        LayerPage.HelpText = ResourceLoader.GetString(210003)
        ' Both pages share one help text, which DistancePage_QueryStatus and
        ' SpatialRefButton_Click restore through CurrentPage.HelpText.
        DistancePage.HelpText = LayerPage.HelpText
    End Sub

    Private Sub SpiderDiagramWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help link as the wizard's Help button.
                HelpNative.ShowHyperLink(Me.Handle.ToInt32, "ET_LINK_SpiderDiagramWizard")
        End Select


    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHyperLink(Me.Handle.ToInt32, "ET_LINK_SpiderDiagramWizard")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancel closes the wizard only after the user answers Yes.
        If MsgBox(My.Resources.mExit, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.mCancel) = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal P As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' The handler acts only when the page passed in is DistancePage, so Finish reflects any
        ' distance already typed.
        If Not P Is DistancePage Then Exit Sub

        DistancePage_QueryStatus()

    End Sub

    ''' <summary>
    ''' Filled by ShowSaveDialog in cmdResultShape_Click; Finish reads fullName, classReplace,
    ''' locationPath, baseName and locationCategory from it.
    ''' </summary>
    Dim m_SaveFeatureClassInfo As AppContext.DatasetNameInfo
    ''' <summary>
    ''' Set from the start layer whenever cmbLay changes, replaced by a matching SpatialRefButton
    ''' choice, and passed to Generate at Finish.
    ''' </summary>
    Dim m_Srs As ISpatialReference

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim p_Application As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim p_Map As IMap
        Dim p_MxDocument As IMxDocument = CType(p_Application.Document, IMxDocument)
        p_Map = p_MxDocument.FocusMap

        Try

            Dim msgTitle As String = Me.Text


            ' Layers are carried as combo text and resolved again by name here, so a rename
            ' between picking and Finish makes the lookup fail inside the Try.
            Dim p_InLayerName As String = cmbLay.Text

            Dim p_InLayerName1 As String = cmbLay1.Text

            Dim result_fullname As String = m_SaveFeatureClassInfo.fullName

            ' With classReplace set and DATASET_EXISTS returning False, the description turns red,
            ' txtResult is emptied and Finish returns with the wizard still open.
            If m_SaveFeatureClassInfo.classReplace = True Then
                If AppContext.DATASET_EXISTS(m_SaveFeatureClassInfo.locationPath, m_SaveFeatureClassInfo.baseName, m_SaveFeatureClassInfo.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = My.Resources.mDataset & m_SaveFeatureClassInfo.fullName & My.Resources.mAlreadyExists
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' Text that does not parse as a Double throws here. The Catch block logs it and shows
            ' the message, and the wizard stays open.
            Dim cutOffDistance As Double = Convert.ToDouble(DistanceBox.Text)


            Dim strError As String = String.Empty

            'Create a new form class to advise the creation of the new layer
            Dim fReportError As New ResultLogoForm

            ' One result form serves every outcome below and is disposed on each path that shows
            ' it.
            fReportError.Text = msgTitle

            Dim result_featureClass As IFeatureClass = Nothing

            Dim in_layer As IFeatureLayer = LayerLookup.GetLayerByName(p_InLayerName)
            Dim in_featureClass As IFeatureClass = in_layer.FeatureClass

            Dim in_layer1 As IFeatureLayer = LayerLookup.GetLayerByName(p_InLayerName1)
            Dim in_featureClass1 As IFeatureClass = in_layer1.FeatureClass

            ' The second layer's class goes first and the start layer's class second. On False the
            ' error text is shown in the result form, offset 20 pixels up and left of the wizard,
            ' and the wizard closes without generating.
            If KeyTable.ValidateInputClasses(in_featureClass1, strError, in_featureClass) = False Then
                fReportError.ResultLabel.Text = strError
                fReportError.StartPosition = FormStartPosition.Manual
                fReportError.Left = Me.Left - 20
                fReportError.Top = Me.Top - 20
                fReportError.Owner = Me.Owner
                fReportError.ShowDialog()
                fReportError.Dispose()

                'Hide this form
                Me.Close()

                'Release this form and remove it from memory.
                Me.Finalize()

                Exit Sub
            End If

            DialogHelper.WriteFeedback(ResourceLoader.GetString(155480), msgTitle, True)

            ' FeatureCount(Nothing) counts every feature in each class. If either count fails the
            ' FeatureLimit/IsWithinLimit check, the limit message and the closing log lines are
            ' written and nothing is generated.
            If Not KeyTable.IsWithinLimit(KeyTable.FeatureLimit(100, in_featureClass1.FeatureCount(Nothing))) Or Not KeyTable.IsWithinLimit(KeyTable.FeatureLimit(100, in_featureClass.FeatureCount(Nothing))) Then
                Dim limitShown As Boolean = NativeMethods.ShowLimitMessage(msgTitle)
                DialogHelper.WriteFeedback(ResourceLoader.GetString(54127), msgTitle, True)
                DialogHelper.WriteFeedback(ResourceLoader.GetString(54036), "", False)
                fReportError.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' As in validation, the second layer's class comes before the start layer's, followed
            ' by the output name, the distance and m_Srs.
            result_featureClass = BufferBuilder.Generate(in_featureClass1, in_featureClass, result_fullname, cutOffDistance, m_Srs)


            ' A non-Nothing class counts as success: the layer is added, the success text is
            ' shown, and the method returns before the failure reporting below.
            If Not (result_featureClass Is Nothing) Then

                'Add layer to Arcmap
                LayerLookup.AddFeatureClassLayer(result_featureClass, p_Map)

                fReportError.ResultLabel.Text = My.Resources.mPerformedSuccessfully
                DialogHelper.WriteFeedback(ResourceLoader.GetString(54127), msgTitle, True)
                DialogHelper.WriteFeedback(ResourceLoader.GetString(54036), "", False)

                fReportError.StartPosition = FormStartPosition.Manual
                fReportError.Left = Me.Left
                fReportError.Top = Me.Top
                fReportError.Owner = Me.Owner
                fReportError.ShowDialog()
                fReportError.Dispose()

                'Hide this form
                Me.Close()

                'Release this form and remove it from memory.
                Me.Finalize()

                Exit Sub

            End If

            'Other checks
            If strError <> String.Empty Then
                ' Reached only when Generate returned Nothing; any text left in strError is
                ' preferred over the fixed resource message.
                fReportError.ResultLabel.Text = strError
            Else
                fReportError.ResultLabel.Text = ResourceLoader.GetString(203690)
            End If

            'Write code finished in the log file
            DialogHelper.WriteFeedback(ResourceLoader.GetString(54021), msgTitle, True)
            DialogHelper.WriteFeedback(ResourceLoader.GetString(54036), "", False)

            fReportError.StartPosition = FormStartPosition.Manual
            fReportError.Left = Me.Left
            fReportError.Top = Me.Top
            fReportError.Owner = Me.Owner
            fReportError.ShowDialog()
            fReportError.Dispose()

            'Hide this form
            Me.Close()

            'Release this form and remove it from memory.
            Me.Finalize()

        Catch ex As Exception
            ' The Catch path writes the same pair of closing log lines as the other paths, but it
            ' leaves the wizard open.
            DialogHelper.WriteFeedback(ResourceLoader.GetString(54021), Me.Text, True)
            DialogHelper.WriteFeedback(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally

            ' The document and map references are shared with the host and are left for it to manage.

        End Try

    End Sub


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' Each start-layer change re-reads the layer's spatial reference and shows its name and
        ' units. It also resets m_Srs, discarding an earlier SpatialRefButton choice.
        Dim in_layer1 As IFeatureLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        Dim in_featureClass As IFeatureClass = in_layer1.FeatureClass
        Dim in_geomDS1 As IGeoDataset = CType(in_featureClass, IGeoDataset)
        Dim in_spatialRef As ISpatialReference = in_geomDS1.SpatialReference

        SpatialRefLabel.Text = in_spatialRef.Name
        UnitsLabel.Text = NativeMethods.UnitString(in_spatialRef)

        m_Srs = in_spatialRef

        ' The second-layer and output controls appear only after a start layer is picked.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS2.Visible = True
        cmbLay1.Visible = True

        Dim p_Collection As New Collection
        ' Clearing the list and text drops any earlier second-layer pick, so Next stays disabled
        ' until cmbLay1 is chosen again.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty

        p_Collection = LayerLookup.GetLayerByTypeNoSelection("GeometryPoint")

        For i As Integer = 1 To p_Collection.Count
            ' The start layer is left out of the second list by name, so the same layer cannot
            ' fill both slots.
            If cmbLay.Text <> CStr(p_Collection(i)) Then
                cmbLay1.Items.Add(p_Collection(i))
            End If
        Next

        LayerPage_QueryStatus()

    End Sub


    'This function opens the Save dialog box to allow the user to save to specify the location of the output of the Spatial Process
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output location is asked for only once a start layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(My.Resources.mLayerExists, MsgBoxStyle.OkOnly, My.Resources.mIntersectPolylineAtPointWarning)
            Exit Sub
        End If

        ' A True result shows the chosen full name. Otherwise the box is emptied, which keeps Next
        ' disabled.
        If AppContext.ShowSaveDialog(My.Resources.mSelectSourceDataset, m_SaveFeatureClassInfo, Me) = True Then

            'Save the feature class in the textbox
            txtResult.Text = m_SaveFeatureClassInfo.fullName
        Else
            txtResult.Text = String.Empty
        End If

        LayerPage_QueryStatus()

    End Sub

    ''' <summary>
    ''' Next needs a start layer, a second layer and an output name. This check runs after a
    ''' start layer change, the save dialog, or a pick in cmbLay1.
    ''' </summary>
    Private Sub LayerPage_QueryStatus()

        'Enable next button
        If cmbLay.SelectedIndex < 0 Then
            ' The checks run in order, and the first missing input disables Next.
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True

    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        LayerPage_QueryStatus()
    End Sub

    Private Sub DistanceBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DistanceBox.KeyPress
        ' KeyPressEsriDoubleText decides whether the key is swallowed; Handled = True drops the
        ' character from the box.
        e.Handled = NativeMethods.KeyPressEsriDoubleText(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub DistanceBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DistanceBox.TextChanged
        ' Every edit re-runs the Finish check, so clearing the box disables Finish at once.
        DistancePage_QueryStatus()
    End Sub

    Private Sub SpatialRefButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpatialRefButton.Click

        'Select the spatial reference from the layer
        Dim in_layer1 As IFeatureLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        Dim in_featureClass As IFeatureClass = in_layer1.FeatureClass
        Dim in_geomDS1 As IGeoDataset = CType(in_featureClass, IGeoDataset)
        Dim in_spatialRef As ISpatialReference = in_geomDS1.SpatialReference

        ' The dialog starts from the start layer's reference and keeps its XY, Z and M precision
        ' flags. A Nothing result falls back to the layer's own reference.
        m_Srs = NativeMethods.ModifySrs(in_spatialRef, in_spatialRef.HasXYPrecision, in_spatialRef.HasZPrecision, in_spatialRef.HasMPrecision, Me.Handle.ToInt32)

        If Not m_Srs Is Nothing Then
            ' A modified reference that SpatRefInfoAreEqual reports as different is rejected:
            ' m_Srs is restored, a red message is shown and Next is disabled.
            If NativeMethods.SpatRefInfoAreEqual(in_spatialRef, m_Srs) = False Then
                m_Srs = in_spatialRef
                MainWizard.labDescription.Text = My.Resources.mSrs
                MainWizard.labDescription.ForeColor = Color.Red
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            ' An accepted reference clears any red warning and updates the units and name labels
            ' to the new m_Srs.
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = SystemColors.ControlText

            UnitsLabel.Text = NativeMethods.UnitString(m_Srs)
            SpatialRefLabel.Text = m_Srs.Name


        Else
            m_Srs = in_spatialRef

        End If

        DistancePage_QueryStatus()

    End Sub

    Private Sub DistancePage_QueryStatus()

        'Enable finish button
        If DistanceBox.Text = String.Empty Then
            ' Only emptiness is checked here; text that does not parse is caught later at Finish.
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Restores the normal help text and colour, clearing a red warning left by the dataset
        ' check or SpatialRefButton_Click.
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub UnitsLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnitsLabel.Click

    End Sub
End Class
End Namespace
