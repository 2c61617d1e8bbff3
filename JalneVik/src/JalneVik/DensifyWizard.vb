' Builds a densified copy of a chosen map feature layer as a new feature class and adds it to the
' focus map, driven by a two-page wizard. The constructor fills the layer list from the map's
' feature layers. Picking a layer shows its spatial reference units and reveals the output
' controls, and picking an output name fills dat_namefc. setacceptbutton gates Next on having both
' a layer and an output name, while callsetFinish gates Finish on the tolerance and deviation
' boxes. FinishClick reads these values, calls FeatureClassBuilder.Densify, logs the outcome,
' shows a result form and then closes the wizard.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
Public Class DensifyWizard

    ''' <summary>
    ''' Output dataset description, filled by AppContext.getOutputName when an output is picked.
    ''' FinishClick reads its full name, replace flag and location from it.
    ''' </summary>
    Private dat_namefc As AppContext.DatasetNameInfo

    ''' <summary>
    ''' F1 on the form and the wizard's Help button open the same help topic, keyed by wizardID.
    ''' </summary>
    Private Sub DensifyWizard_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            HelpNative.ShowHelp(Me.Handle.ToInt32(), wizardID)
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32(), wizardID)
    End Sub

    ''' <summary>
    ''' The wizard closes only on a Yes answer; on No it stays on the current page with its input
    ''' kept.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim x As MsgBoxResult
        x = MsgBox("Exit Densify Wizard?", vbYesNo + vbQuestion, "Exit Wizard")
        If x = vbYes Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim layColl As New Collection
        'Feature layers for input
        layColl = LayerLookup.getFLayerNamefromMap(getFlayIdentifiersFromMap)
        ' A Nothing result and an empty collection lead to the same message and Close. The Nothing
        ' check comes first, so Count is never read on Nothing.
        If layColl Is Nothing Then
            'Feature layers not found.
            Dim x As MsgBoxResult
            x = MsgBox(errLoadInputFC, vbOKOnly, err_Head)
            Me.Close()
            Exit Sub
        End If
        If layColl.Count = 0 Then
            Dim x As MsgBoxResult
            x = MsgBox(errLoadInputFC, vbOKOnly, err_Head)
            Me.Close()
            Exit Sub
        End If
        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For i = 1 To layColl.Count
            cmbLay.Items.Add(layColl.Item(i))
        Next
        LayerPage.HelpText = wz_Help_Istr1
        ParametersPage.HelpText = LayerPage.HelpText
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pflay As IFeatureLayer
        ' The layer is looked up again by the combo's display text rather than kept as an object,
        ' and its feature class is cast to IGeoDataset to reach the spatial reference.
        pflay = LayerLookup.getFeatureLayeFromMap(cmbLay.Text)
        Dim pFC As IFeatureClass
        pFC = pflay.FeatureClass
        Dim pgeo As IGeoDataset
        pgeo = CType(pFC, IGeoDataset)

        Dim pSpRef As ISpatialReference2
        pSpRef = CType(pgeo.SpatialReference, ISpatialReference2)
        UnitsLabel.Text = NativeMethods.getUnits(pSpRef)

        ' The output controls stay hidden until a layer is chosen. Next stays disabled until an
        ' output name is also present.
        ResultLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        setacceptbutton()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim strFilename As String
        ' An output name cannot be chosen before an input layer.
        If cmbLay.SelectedIndex < 0 Then
            Dim x As MsgBoxResult
            x = MsgBox(err_NoInputFC.ToString, vbOKOnly, err_TitleInput)
            Exit Sub
        Else
            strFilename = wzSc_OPShapeDensOut
            Dim gotOutputName As Boolean
            ' getOutputName starts from the default name and fills dat_namefc. On a False result
            ' the text box is cleared, which in turn disables Next.
            gotOutputName = AppContext.getOutputName(strFilename, dat_namefc, Me)
            If gotOutputName = True Then
                txtResult.Text = dat_namefc.fullName
            Else
                txtResult.Text = String.Empty
            End If
        End If
        setacceptbutton()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output text is non-empty; each failing
    ''' check disables it and returns at once.
    ''' </summary>
    Private Sub setacceptbutton()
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

    Private Sub MainWizard_OnMoveNext(ByVal PageMovingTo As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Entering the parameters page re-evaluates Finish, so its state matches whatever the
        ' boxes already hold.
        If PageMovingTo Is Me.ParametersPage Then
            callsetFinish()
        End If
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        'Init 
        Dim pMxDoc As IMxDocument
        Dim pApp As IApplication
        pApp = CType(AppContext.MxApplication, IApplication)
        pMxDoc = CType(pApp.Document, IMxDocument)
        Dim myMap As IMap
        myMap = pMxDoc.FocusMap
        Dim deviation As Double
        Dim tol As Double
        Dim outfn As String
        Dim formTitle As String
        Dim onlayer As String
        Dim test2 As Boolean
        Dim formReturn As DialogResult

        ' Any exception in this block, such as CDbl failing on the text boxes, is caught and
        ' its message shown. The wizard then stays open.
        Try
            formTitle = Me.Text
            onlayer = cmbLay.Text
            outfn = dat_namefc.fullName
            ' When classReplace is set and fileExistsindGDB returns False, a red message is shown
            ' and the output text is cleared. Finish then returns without densifying, so the user
            ' must pick the output again.
            If dat_namefc.classReplace = True Then
                If AppContext.fileExistsindGDB(dat_namefc.locationPath, dat_namefc.baseName, dat_namefc.locationCategory) = False Then
                    MainWizard.labDescription.Text = err_FileExists_now1 + dat_namefc.fullName + err_FileExists_now2
                    MainWizard.labDescription.ForeColor = Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            tol = CDbl(ToleranceBox.Text)
            deviation = CDbl(DeviationBox.Text)
            Dim errorText As String = String.Empty
            'result form
            Dim objform As New ResultLogoForm
            objform.Text = formTitle
            Dim flay As IFeatureLayer = LayerLookup.getFeatureLayeFromMap(onlayer)
            Dim pFC As IFeatureClass = flay.FeatureClass
            Dim WrkMsg As String = "to ShapeFile"
            DialogHelper.writelogx(WrkMsg, formTitle, True)

            Dim densifiedFC As IFeatureClass = Nothing
            ' The source class, output full name, tolerance, deviation and wz_pdf_ints go to
            ' Densify. A Nothing result is treated as failure.
            densifiedFC = FeatureClassBuilder.Densify(pFC, outfn, tol, deviation, wz_pdf_ints)

            ' On success the new class is added to the focus map. Both branches write two log
            ' entries: an outcome message under the form title, then a closing entry with an empty
            ' title.
            If Not densifiedFC Is Nothing Then
                LayerLookup.addgr2lay(densifiedFC, myMap)
                objform.ResultLabel.Text = "ready"
                test2 = DialogHelper.writelogx(ResourceLoader.GetString(54127), formTitle, True)
                DialogHelper.writelogx(ResourceLoader.GetString(54036), "", False)
            Else
                If errorText = String.Empty Then
                    objform.ResultLabel.Text = "failure"
                Else
                    objform.ResultLabel.Text = errorText
                End If
                test2 = DialogHelper.writelogx(ResourceLoader.GetString(54021), formTitle, True)
                test2 = DialogHelper.writelogx(ResourceLoader.GetString(54036), "", False)
            End If
            ' The result form opens at the wizard's position with the same owner. ShowDialog
            ' blocks, so the wizard closes only after the result form is dismissed.
            objform.StartPosition = FormStartPosition.Manual
            objform.Left = Me.Left
            objform.Top = Me.Top
            objform.Owner = Me.Owner
            formReturn = objform.ShowDialog()

            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            DialogHelper.writelogx(ResourceLoader.GetString(54021), Me.Text, True)
            DialogHelper.writelogx(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, vbOKOnly, err_Head)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub ToleranceBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceBox.KeyPress
        ' Both number boxes share this key filter; setting Handled to True drops the keystroke.
        e.Handled = NativeMethods.FilterDoubleInput(CType(sender, TextBox), e.KeyChar, False)
    End Sub
    Private Sub ToleranceBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToleranceBox.TextChanged
        callsetFinish()
    End Sub
    Private Sub DeviationBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeviationBox.KeyPress
        e.Handled = NativeMethods.FilterDoubleInput(CType(sender, TextBox), e.KeyChar, False)
    End Sub
    Private Sub DeviationBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviationBox.TextChanged
        callsetFinish()
    End Sub
    ''' <summary>
    ''' Finish needs a non-empty tolerance that parses to a nonzero number and a non-empty
    ''' deviation. For example, tolerance "0" disables Finish, while "2.5" with deviation "1"
    ''' enables it. On success the description label is reset to the page help text in normal color,
    ''' replacing any red message left by FinishClick.
    ''' </summary>
    Private Sub callsetFinish()
        If ToleranceBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Dim tolValue As Double
        If Not Double.TryParse(ToleranceBox.Text, tolValue) OrElse tolValue = 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If DeviationBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
