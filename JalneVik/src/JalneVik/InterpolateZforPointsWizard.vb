' A wizard form that collects a source layer, a target layer and an output feature class, then
' runs Interpolator.InterpolateZ on the two layers' feature classes and adds the result to the
' focus map. The constructor fills the source list, and choosing a source rebuilds the target list
' and reveals the later steps. cmdResultShape_Click fills the shared ResultLayer field.
' SetStateFinish is called after each of these choices, so Finish becomes enabled only once all
' three are set. FinishClick then reads the combo texts and ResultLayer, runs the checks and the
' interpolation, shows ResultLogoForm and closes the wizard.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports App
Namespace JalneVik
Public Class InterpolateZforPointsWizard

    ''' <summary>
    ''' If the layer lookup returns Nothing or an empty collection, the same message is shown and
    ''' the form closes before any combo item is added.
    ''' </summary>
    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        ' The new Collection is replaced at once by the lookup's result, so only that result is
        ' used.
        Dim ColLay As New Collection
        ColLay = LayerLookup.GetLayerNames(ResourceLoader.ane(16459))
        If ColLay Is Nothing Then
            Dim res As MsgBoxResult
            res = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        If ColLay.Count = 0 Then
            Dim res As MsgBoxResult
            res = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs 1 to Count and adds names in the
        ' order the lookup returned them.
        For i As Integer = 1 To ColLay.Count
            Dim index As Integer = Me.LayerComboBox.Items.Add(ColLay(i))
        Next

        Me.ResultPage.HelpText = ResourceLoader.ane(50444)
    End Sub

    Private Sub KeyHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key code 112 is F1, so it opens the same help topic as the Help button.
        If e.KeyCode = 112 Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, "app_details/index_intro_data_tools.html#interpolate_z_for_points")
        End If
    End Sub
    Private Sub HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, "app_details/index_intro_data_tools.html#interpolate_z_for_points")
    End Sub

    Private Sub CancelClick() Handles MainWizard.CancelClick
        ' The wizard closes only on Yes; No leaves every choice as it was.
        If MsgBox(ResourceLoader.ane(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.ane(203440)) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Filled by AppContext.SelectOutputClass in cmdResultShape_Click. Finish stays disabled until txtResult
    ''' holds its fullName, so FinishClick only runs after it is set.
    ''' </summary>
    Dim ResultLayer As AppContext.DatasetNameInfo

    Private Sub MainWizard_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub


    Private Sub FinishClick() Handles MainWizard.FinishClick


        Dim mxApp As IApplication
        mxApp = AppContext.MxApplication


        Dim pDoc As IMxDocument

        pDoc = mxApp.Document
        Dim pMap1 As IMap
        pMap1 = pDoc.FocusMap

        Try
            Dim sCaption As String
            ' The form's caption is reused as the title of the progress messages and the result
            ' form.
            sCaption = Me.Text()
            Dim sIn1 As String
            ' Layers are identified by their displayed names, which GrabLayer resolves back to
            ' layers.
            sIn1 = LayerComboBox.Text

            Dim sOut As String
            sOut = ResultLayer.fullName


            ' When the output would replace an existing class, AppContext.DeleteExistingClass must succeed first.
            ' Otherwise the error is shown in red, the output path is cleared, and the dialog
            ' stays open.
            If ResultLayer.classReplace = True Then
                If Not AppContext.DeleteExistingClass(ResultLayer.locationPath, ResultLayer.baseName, ResultLayer.locationCategory) Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.ane(203465) & ResultLayer.fullName & ResourceLoader.ane(203500)
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    ' Clearing txtResult first makes SetStateFinish disable Finish, so the user
                    ' must pick an output again before retrying.
                    SetStateFinish()
                    Exit Sub
                End If
            End If

            Dim sIn3 As String
            sIn3 = TargetLayerComboBox.Text

            Dim descrString As String = String.Empty
            Dim frmRes As New ResultLogoForm
            frmRes.Text = sCaption

            Dim flNormal As IFeatureLayer

            Dim flField As IFeatureLayer
            Dim fcNormal As IFeatureClass
            Dim fcField As IFeatureClass
            Dim fcResult As IFeatureClass = Nothing
            Dim res As Boolean

            flNormal = LayerLookup.GrabLayer(sIn1)
            fcNormal = flNormal.FeatureClass

            flField = LayerLookup.GrabLayer(sIn3)
            fcField = flField.FeatureClass

            ' When KeyTable.ew returns False, descrString is shown in the result form and the
            ' wizard closes without interpolating; the form sits 20 pixels up and left of the
            ' wizard, e.g. a wizard at (300, 200) puts it at (280, 180).
            If Not KeyTable.ew(fcNormal, descrString, Nothing) Then

                frmRes.ResultLabel.Text = descrString
                frmRes.StartPosition = FormStartPosition.Manual
                frmRes.Left = Me.Left - 20
                frmRes.Top = Me.Top - 20
                frmRes.Owner = Me.Owner
                frmRes.ShowDialog()
                frmRes.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' This ShowMessage call with True is paired with a later ShowMessage call with False
            ' on every exit path below, the Catch block included.
            res = DialogHelper.ShowMessage(ResourceLoader.ane(155480), sCaption, True)
            ' When KeyTable.gc fails, the wizard closes without running Interpolator.InterpolateZ.
            If Not KeyTable.gc(KeyTable.fc(100, fcNormal.FeatureCount(Nothing))) Then
                res = NativeMethods.ht(sCaption)
                DialogHelper.ShowMessage(ResourceLoader.ane(54127), sCaption, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                frmRes.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If


            ' Interpolator.InterpolateZ returns Nothing when it builds no result. Only a non-null class is
            ' added to the focus map.
            fcResult = Interpolator.InterpolateZ(fcNormal, fcField, sOut)
            ' On success the result form opens at the wizard's own position, not offset, and the
            ' wizard closes after it is dismissed.
            If Not fcResult Is Nothing Then
                LayerLookup.AddFeatureClassToMap(fcResult, pMap1)
                frmRes.ResultLabel.Text = ResourceLoader.ane(137087)

                res = DialogHelper.ShowMessage(ResourceLoader.ane(54127), sCaption, True)
                res = DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)

                frmRes.StartPosition = FormStartPosition.Manual

                frmRes.Left = Me.Left
                frmRes.Top = Me.Top
                frmRes.Owner = Me.Owner
                frmRes.ShowDialog()
                frmRes.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub



            Else
                ' descrString keeps whatever text it holds after the KeyTable.ew call; if it is
                ' still empty, a fixed resource message is used instead.
                If descrString = String.Empty Then
                    frmRes.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    frmRes.ResultLabel.Text = descrString
                End If
                res = DialogHelper.ShowMessage(ResourceLoader.ane(54021), sCaption, True)
                res = DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                frmRes.StartPosition = FormStartPosition.Manual
                frmRes.Left = Me.Left
                frmRes.Top = Me.Top
                frmRes.Owner = Me.Owner
                frmRes.ShowDialog()
                frmRes.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

        Catch ex As Exception
            ' Any exception from the steps above ends here; the result form is not shown and the
            ' wizard stays open, so the user can change inputs and retry.
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' The target list is rebuilt on every source change, and its text is cleared, so
    ''' SetStateFinish disables Finish until a new target is picked.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged

        Dim ColLay As New Collection
        Me.TargetLayerComboBox.Items.Clear()
        Me.TargetLayerComboBox.Text = String.Empty


        ' This list uses a different resource key from the constructor's list, so source and
        ' target candidates can differ.
        ColLay = LayerLookup.GetLayerNames(ResourceLoader.ane(9171))
        If Not ColLay Is Nothing Then

            For i As Integer = 1 To ColLay.Count


                ' Names are compared as text, so the chosen source layer never appears as a
                ' target.
                If Not Me.LayerComboBox.Text = ColLay(i).ToString Then
                    Dim index As Integer = Me.TargetLayerComboBox.Items.Add(ColLay(i))
                End If


            Next

        End If

        ' These controls are revealed on the first source selection, and nothing in this form
        ' hides them again.
        Me.Step1Label.Visible = True
        Me.TargetLayerComboBox.Visible = True
        Me.Step2Label.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        SetStateFinish()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click


        ' An output can only be chosen after a source layer is selected; otherwise a message is
        ' shown and ResultLayer is left untouched.
        If LayerComboBox.SelectedIndex < 0 Then
            Dim DescrString As String
            DescrString = ResourceLoader.ane(205145)
            Dim res As MsgBoxResult
            res = MsgBox(DescrString, MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
            Exit Sub
        End If

        Dim msg As String = ResourceLoader.ane(203880)
        ' When SelectOutputClass returns False, txtResult is emptied, which keeps Finish disabled
        ' even if ResultLayer still holds earlier values.
        If AppContext.SelectOutputClass(msg, ResultLayer, Me) = True Then
            Me.txtResult.Text = ResultLayer.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        SetStateFinish()

    End Sub


    Private Sub TargetLayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetLayerComboBox.SelectedIndexChanged
        SetStateFinish()
    End Sub

    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        ' Setting e.Handled to True stops the typed character from reaching the text box, so
        ' FilterNumericKey's result decides whether it is kept.
        e.Handled = NativeMethods.FilterNumericKey(txt, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when both combos have a selection and an output path is set. It is
    ''' re-evaluated after a source pick, a target pick or an output choice.
    ''' </summary>
    Sub SetStateFinish()

        Dim descrString As String = String.Empty

        ' The three checks run in order, and the first one that fails disables Finish and returns;
        ' Finish is enabled only if all three pass.
        If (Me.LayerComboBox.SelectedIndex < 0) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If (Me.TargetLayerComboBox.SelectedIndex < 0) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
