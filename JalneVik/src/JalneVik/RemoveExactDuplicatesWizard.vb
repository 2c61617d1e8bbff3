' A wizard form for ArcMap that removes exact duplicate features from a chosen feature layer and
' writes the result to a new feature class, which is then added to the focus map. The user first
' picks a layer in cmbLay. That choice fills cmbLay1 with other layers of the same geometry type
' and reveals the output controls. cmdResultShape then sets the shared outputClass field through a
' save-as dialog, and FinishClick reads it back. SetFinish is called after each of these steps and
' enables Finish only once both a layer and an output path exist.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Public Class RemoveExactDuplicatesWizard


    ''' <summary>
    ''' Output target chosen in cmdResultShape_Click; FinishClick reads its fullName, classReplace
    ''' flag and location fields.
    ''' </summary>
    Private outputClass As AppContext.DatasetNameInfo

    ''' <summary>
    ''' Fills cmbLay with the layers LayerLookup returns for resource 111004. A Nothing or empty
    ''' collection shows a message and closes the form; Return stops the rest of the constructor
    ''' running.
    ''' </summary>
    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim pColl As New Collection
        pColl = LayerLookup.GetLayers(ResourceLoader.GetString(111004))

        If pColl Is Nothing Then
            Call MsgBox(ResourceLoader.GetString(203921), , ResourceLoader.GetString(203980))
            Me.Close()
            Return
        End If
        If pColl.Count = 0 Then
            Call MsgBox(ResourceLoader.GetString(203921), , ResourceLoader.GetString(203980))
            Me.Close()
            Return
        End If

        Dim i As Integer
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To pColl.Count
            Call cmbLay.Items.Add(pColl.Item(i))
        Next i
        Me.ResultPage.HelpText = ResourceLoader.GetString(231562)
    End Sub

    Private Sub RemoveExactDuplicatesWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the same help topic as the wizard's Help button.
            HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(231521))
        Else : Exit Sub
        End If
    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(231521))
    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the wizard; No leaves all selections intact.
        If MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ResourceLoader.GetString(203440)) = MsgBoxResult.Yes Then
            Me.Close()
        Else : Exit Sub
        End If
    End Sub
    Private Sub MainWizard_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub
    ''' <summary>
    ''' Steps run in order: the replace check, the KeyTable identical-feature check, the progress
    ''' setup, and then the removal itself. Each early exit closes or resets before the removal
    ''' runs.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Try

            Dim strForm As String = Me.Text
            Dim strlay As String = cmbLay.Text
            Dim strRes As String = outputClass.fullName

            ' When the output would replace an existing class, CheckTable3 must pass. Otherwise
            ' the description turns red, the result path is cleared, and SetFinish disables Finish
            ' until a new output is chosen.
            If outputClass.classReplace = True Then
                If AppContext.CheckTable3(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & outputClass.fullName & ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Call SetFinish()
                    Exit Sub
                End If
            End If

            ' The second layer is optional. If its name resolves to no layer, pFtrClsConMesa stays
            ' Nothing and is passed on as Nothing.
            Dim strLayConMesa As String = cmbLay1.Text
            Dim strMsg As String = String.Empty
            Dim pFom As New ResultLogoForm
            pFom.Text = strForm

            Dim pResultShapeCls As IFeatureClass = Nothing
            Dim pFtrLay As IFeatureLayer = LayerLookup.GetLayerByName(strlay)
            Dim pFtrCls As IFeatureClass = pFtrLay.FeatureClass
            Dim pConMesaFtrLay As IFeatureLayer = LayerLookup.GetLayerByName(strLayConMesa)
            Dim pFtrClsConMesa As IFeatureClass = Nothing

            If pConMesaFtrLay IsNot Nothing Then pFtrClsConMesa = pConMesaFtrLay.FeatureClass

            ' If this check fails, its message is shown in the result form and the wizard closes
            ' without removing anything. strMsg is also reused below as the failure text.
            If Not KeyTable.checkIdenticalFeature(pFtrCls, strMsg, Nothing) Then
                pFom.ResultLabel.Text = strMsg
                pFom.StartPosition = FormStartPosition.Manual
                ' Places the result form 20 pixels up and left of the wizard; the success path
                ' below uses the wizard's own position.
                pFom.Left = Me.Left - 20
                pFom.Top = Me.Top - 20
                pFom.Owner = Me.Owner
                pFom.ShowDialog()
                pFom.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(155480), strForm, True)

            ' The progress step is derived from 100 and the input feature count. If IsProgressOk
            ' rejects it, the progress labels are reset and the wizard closes before
            ' RemoveDuplicates is called.
            If Not KeyTable.IsProgressOk(KeyTable.SetProgressPosition(100, pFtrCls.FeatureCount(Nothing))) Then
                Dim bRed As Boolean = NativeMethods.ArcgisMessage(strForm)
                Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54127), strForm, True)
                Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54036), "", False)
                pFom.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Passes the input class, the output full name, a resource string and the optional
            ' second class; a Nothing return is treated as failure.
            pResultShapeCls = DuplicateRemover.RemoveDuplicates(pFtrCls, strRes, ResourceLoader.GetString(54199), pFtrClsConMesa)

            ' On success the new class is added to the focus map. On failure the result text is
            ' strMsg, or a fallback string when strMsg is empty.
            If pResultShapeCls IsNot Nothing Then
                Call LayerLookup.addFeatureClass(pResultShapeCls, pMap)
                pFom.ResultLabel.Text = ResourceLoader.GetString(137087)
                Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54127), strForm, True)
                Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54036), "", False)
            Else
                If strMsg = String.Empty Then
                    pFom.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    pFom.ResultLabel.Text = strMsg
                End If
                Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54021), strForm, True)
                Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54036), "", False)
            End If

            pFom.StartPosition = FormStartPosition.Manual
            pFom.Left = Me.Left
            pFom.Top = Me.Top
            pFom.Owner = Me.Owner
            pFom.ShowDialog()
            pFom.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Any exception clears the progress label and reports the message, but the wizard
            ' stays open so the user can retry.
            Call DialogHelper.SetProgressLabel(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' A negative index means nothing is selected, so the dependent controls are left
        ' unchanged.
        If cmbLay.SelectedIndex < 0 Then
            Exit Sub
        End If

        With cmbLay
            Dim strLayName As String = .Text
            Dim pLayer As IFeatureLayer = LayerLookup.GetLayerByName(strLayName)
            .Text = strLayName

            Dim pFeatureClass As IFeatureClass = pLayer.FeatureClass
            Dim geometryType As String = NativeMethods.GetGeometryType(pFeatureClass)
            ' For this geometry type, the message is shown, the second-layer list is cleared and
            ' Finish is disabled.
            If geometryType = ResourceLoader.GetString(68506) Then
                Call MsgBox(ResourceLoader.GetString(230495), , ResourceLoader.GetString(148))
                cmbLay1.Items.Clear()
                cmbLay1.Text = String.Empty
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            ' cmbLay1 is rebuilt from the layers of the same geometry type, skipping the layer
            ' chosen in cmbLay. For example, with layers A, B and C of that type and A selected,
            ' cmbLay1 lists B and C.
            Dim pColl As New Collection

            cmbLay1.Items.Clear()
            cmbLay1.Text = String.Empty
            pColl = LayerLookup.GetLayers(geometryType)
            If Not pColl Is Nothing Then

                Dim ii As Integer
                For ii = 1 To pColl.Count
                    If Not cmbLay.Text = pColl.Item(ii).ToString Then
                        Call cmbLay1.Items.Add(pColl.Item(ii))
                    End If
                Next
            End If
            ' The output controls are hidden until a valid layer is chosen; SetFinish then
            ' re-checks whether Finish can be enabled.
            Me.labS1.Visible = True
            Me.cmbLay1.Visible = True
            Me.labS2.Visible = True
            Me.txtResult.Visible = True
            Me.cmdResultShape.Visible = True
            Me.SetFinish()
        End With
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An input layer must be chosen before an output can be set.
        If cmbLay.SelectedIndex < 0 Then
            Call MsgBox(ResourceLoader.GetString(205145), , ResourceLoader.GetString(148))
            Exit Sub
        End If

        ' Only a True result from the save-as dialog fills txtResult, so an empty box means no
        ' usable output.
        If AppContext.IsSaveASNotCreateFGDB(ResourceLoader.GetString(203880), outputClass, Me) Then
            Me.txtResult.Text = outputClass.fullName

        Else : Me.txtResult.Text = String.Empty
        End If
        Call SetFinish()
    End Sub
    Private Sub txtX1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting Handled to the helper's return value suppresses the key whenever it returns
        ' True.
        e.Handled = NativeMethods.EvaluaEnterProyectado(CType(sender, TextBox), e.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Finish stays disabled until cmbLay has a selection and txtResult is non-empty; each handler
    ''' that changes either one calls this method again.
    ''' </summary>
    Private Sub SetFinish()
        Dim ErrStr As String = String.Empty

        If cmbLay.SelectedIndex < 0 Then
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
