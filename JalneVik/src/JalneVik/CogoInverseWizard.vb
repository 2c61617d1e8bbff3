' A wizard form that builds an inverse-measures feature class from a feature layer the user picks,
' then adds the new class to the focus map. The constructor fills the layer list. Choosing a layer
' and browsing for an output class both re-check whether Next may be enabled. Leaving the
' direction page enables Finish. The Finish handler reads the radio, check box and accuracy
' choices, runs the build behind a progress display, and reports the outcome in a result form
' before closing.
#Region "Imports"
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

#End Region

Namespace JalneVik
Public Class CogoInverseWizard
#Region "Vars"
    ''' <summary>
    ''' Filled by the output browse dialog. The Finish handler reads its full name, replace flag,
    ''' location path, base name and category.
    ''' </summary>
    Dim outputClass As AppContext.DatasetNameInfo
    Dim pDLspck As AppContext.DatasetNameInfo
#End Region
#Region "New"
    Public Sub New()
        MyBase.New()
        ' Processes pending window messages before the designer builds the controls.
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i As Integer

        Dim pColClasses As Collection = New Collection

        ' The looked-up collection replaces the empty one created above. A Nothing result and an
        ' empty result get the same message and close.
        pColClasses = LayerLookup.GetClassesForShapeFile(DeclarationsIn.wsList130_193)

        If pColClasses Is Nothing Then
            Dim resmsg As MsgBoxResult
            resmsg = MsgBox(DeclarationsIn.NoTinList128847, MsgBoxStyle.OkOnly, DeclarationsIn.titleList)
            Me.Close()
        ElseIf pColClasses.Count = 0 Then
            Dim resmsg As MsgBoxResult
            resmsg = MsgBox(DeclarationsIn.NoTinList128847, MsgBoxStyle.OkOnly, DeclarationsIn.titleList)
            Me.Close()
        Else
            With pColClasses
                ' A VB Collection is 1-based, so items run from 1 to Count inclusive.
                For i = 1 To .Count
                    cmbLay.Items.Add(.Item(i))
                Next
            End With

            ' Both pages share the same help text.
            LayerPage.HelpText = DeclarationsIn.Back8001
            DirectionPage.HelpText = LayerPage.HelpText

        End If
    End Sub
#End Region
    Private Sub Wizard1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same shared HTML help as the wizard's Help button.
                HelpNative.HTMLWizHelp(Me.Handle.ToInt32, DeclarationsIn.pSharedHTMLName)
        End Select
    End Sub
    Private Sub crInverse130_HelpClick() Handles MainWizard.HelpClick
        HelpNative.HTMLWizHelp(Me.Handle.ToInt32, DeclarationsIn.pSharedHTMLName)
    End Sub
#Region "Cancel"
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim result As MsgBoxResult
        result = MsgBox(DeclarationsIn.AskClose92335, MsgBoxStyle.Question + MsgBoxStyle.YesNo, DeclarationsIn.titleAskClose)
        ' Any answer other than Yes leaves the wizard open.
        If result <> MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub
#End Region

#Region "Wizard1_OnMoveNext(ByVal WizardPage As NorlaTro.WizardPage)"
    Private Sub Wizard1_OnMoveNext(ByVal WizardPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is enabled only when the user moves on from the direction page.
        If WizardPage Is DirectionPage Then

            SaveInterface_Method()

        End If
    End Sub
#End Region

#Region "Wizard1_FinishClick Sub"
    ''' <summary>
    ''' Every path through the Try reaches the Finally, including the early Exit Sub returns, so the
    ''' result form is always disposed.
    ''' </summary>
    Private Sub cb12calc_Click() Handles MainWizard.FinishClick
        Dim pMxApp As IApplication = AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pMxApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        ' Any exception is reported in a message box, and the wizard stays open.
        Dim frm As ResultLogoForm = Nothing
        Try


            Dim pLayer As IFeatureLayer
            Dim pFeatureClass As IFeatureClass
            pLayer = LayerLookup.GetLayerFromName(cmbLay.Text)
            pFeatureClass = pLayer.FeatureClass
            Dim sOLDTITLE As String = Me.Text
            Dim strNewFC As String = outputClass.fullName
            Dim blnNewResultClass As Boolean = outputClass.classReplace
            ' When the replace flag is set, the chosen output class must already exist. Otherwise
            ' a red message is shown and txtResult is cleared, and the wizard stays open.
            If blnNewResultClass = True Then
                If AppContext.DatasetExists(outputClass.locationPath, _
                                              outputClass.baseName, _
                                              outputClass.locationCategory) = False Then
                    MainWizard.labDescription.Text = DeclarationsIn.NOFC92374 & outputClass.fullName & "."
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim strInverseType As String
            ' Each direction-type radio maps to its own string. Type3Radio, or no checked radio,
            ' falls through to the last type.
            If Type0Radio.Checked Then
                strInverseType = DeclarationsIn.DirTypePara_219822
            ElseIf Type1Radio.Checked Then
                strInverseType = DeclarationsIn.DirTypeSemiPara_219826
            ElseIf Type2Radio.Checked Then
                strInverseType = DeclarationsIn.DirTypeSemiAntiPara_219820
            Else
                strInverseType = DeclarationsIn.DirTypeAntiPara_219812
            End If

            Dim strUnits As String
            ' The unit radios map the same way, and the Else branch uses a resource string.
            If Unit0Radio.Checked Then
                strUnits = DeclarationsIn.UnitsDeg_219769
            ElseIf Unit1Radio.Checked Then
                strUnits = DeclarationsIn.UnitsDec_219753
            ElseIf Unit2Radio.Checked Then
                strUnits = DeclarationsIn.UnitsMin_219774
            ElseIf Unit3Radio.Checked Then
                strUnits = DeclarationsIn.UnitsGra_219798
            Else
                strUnits = ResourceLoader.GetString(63353)
            End If

            Dim bKeepXY As Boolean
            Dim bKeepZM As Boolean
            bKeepXY = XyCheckBox.Checked
            bKeepZM = ZmCheckBox.Checked

            ' CInt throws on empty or non-numeric text, which lands in the Catch below. It rounds
            ' decimals, so "2.6" becomes 3.
            Dim linearaccuracy As Integer = CInt(Me.LinearTextBox.Text)
            Dim angularaccuracy As Integer = CInt(Me.AngularTextBox.Text)

            Dim strNewFClocation As String = String.Empty
            ' Created before any exit path so that the Finally can dispose it.
            frm = New ResultLogoForm
            frm.Text = sOLDTITLE

            ' When this check returns False, the result form shows strNewFClocation at 20 pixels
            ' up and left of the wizard. The wizard then closes without building anything.
            If KeyTable.ExistingFileorClass_Method(pFeatureClass, strNewFClocation, Nothing) = False Then
                frm.ResultLabel.Text = strNewFClocation
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Me.Owner

                Dim nresult As MsgBoxResult
                nresult = CType(frm.ShowDialog(), MsgBoxResult)

                Me.Close()
                Me.Finalize()
                Exit Sub
            End If


            Dim bNObject As Boolean
            Dim strMsg As String = DeclarationsIn.ProgSpatialAnalysis_128474
            ' The progress display opens here. Each later exit path, including the Catch, closes
            ' it with the False call using resource 54036.
            DialogHelper.ProgressUpdate(strMsg, sOLDTITLE, True)

            'EXIT IF USER SAYS NO 
            If KeyTable.ProgressUpdateInitialize(KeyTable.ProgressInterval(100, pFeatureClass.FeatureCount(Nothing))) = False Then
                ' The user declined at progress start, so the "not added" message is shown and the
                ' wizard closes.
                bNObject = NativeMethods.ProgressUpdateCancel(sOLDTITLE)
                strMsg = DeclarationsIn.InvNotAdded128585
                DialogHelper.ProgressUpdate(strMsg, sOLDTITLE, True)
                DialogHelper.ProgressUpdate(ResourceLoader.GetString(54036), "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim pFNewFeatClass As IFeatureClass = Nothing
            ' Builds the new class from the source features using the output name and every option
            ' gathered above. A Nothing result means nothing was produced.
            pFNewFeatClass = FeatureClassBuilder2.GetInverseMeasures_Method(pFeatureClass, strNewFC, _
                                                                bKeepXY, bKeepZM, _
                                                                strInverseType, strUnits, _
                                                                linearaccuracy, angularaccuracy)
            If pFNewFeatClass Is Nothing = False Then
                ' A successful result is added to the focus map as a new layer before the
                ' completion text is set.
                LayerLookup.AddLayerToMap_Method(pFNewFeatClass, pMap)
                frm.ResultLabel.Text = DeclarationsIn.OperationComplete131286
                strMsg = DeclarationsIn.InvAdded128583
                DialogHelper.ProgressUpdate(strMsg, sOLDTITLE, True)
                DialogHelper.ProgressUpdate(ResourceLoader.GetString(54036), "", False)
            Else
                ' On failure the label falls back to the Nothing_183226 text when no location
                ' string is available.
                If strNewFClocation = String.Empty Then
                    frm.ResultLabel.Text = DeclarationsIn.Nothing_183226
                Else
                    frm.ResultLabel.Text = strNewFClocation 'write location
                End If
                strMsg = DeclarationsIn.InvNotAdded128585
                DialogHelper.ProgressUpdate(strMsg, sOLDTITLE, True)
                DialogHelper.ProgressUpdate(ResourceLoader.GetString(54036), "", False)
            End If


            ' The final result form is placed exactly over the wizard and shares its owner.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Me.Owner
            Dim result As System.Windows.Forms.DialogResult
            result = frm.ShowDialog()

            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Closes the progress display before reporting the error, so no progress window is
            ' left open behind the message box.
            DialogHelper.ProgressUpdate(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, DeclarationsIn.titleList)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
#End Region

#Region "cmbCopyFC_SelectedIndexChanged Sub"
    ''' <summary>
    ''' Looks the layer up by its displayed name. It then reveals the output and keep-XY/ZM controls
    ''' and re-evaluates whether Next is allowed.
    ''' </summary>
    Private Sub cmbCopyFC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim pL As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pGDS As IGeoDataset
        Dim pSpRef As ISpatialReference2
        pL = LayerLookup.GetLayerFromName(cmbLay.Text)
        pFC = pL.FeatureClass
        pGDS = pFC
        pSpRef = pGDS.SpatialReference
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        labS2.Visible = True
        XyCheckBox.Visible = True
        ZmCheckBox.Visible = True

        ctl_enable_Sub()
    End Sub
#End Region

#Region "cb12SearchSHP_Click Sub"
    Private Sub cb12SearchSHP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output class is only browsed for after a layer has been chosen.
        If cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult
            result = MsgBox(DeclarationsIn.SelectPoint205132, MsgBoxStyle.OkOnly, DeclarationsIn.titleSelect)
            Exit Sub
        End If

        Dim DialogString As String
        DialogString = DeclarationsIn.ResultFC203867
        Dim pOwnerForm As System.Windows.Forms.Form = Me
        ' A cancelled or failed browse clears the result text, which in turn disables Next through
        ' ctl_enable_Sub.
        If AppContext.BrowseForGeodatabaseClass_Method(DialogString, outputClass, pOwnerForm) = True Then
            txtResult.Text = outputClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ctl_enable_Sub()
    End Sub
#End Region

#Region "ctl_enable_Sub Sub"
    Private Sub ctl_enable_Sub()
        ' Next is enabled on the current page only when a layer is selected and an output name is
        ' present. Both the layer change and the browse handler call this.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub
#End Region

#Region "Cal12LargerMinor_KeyPress Sub"
    Private Sub Cal12LargerMinor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim dTextBox As System.Windows.Forms.TextBox
        dTextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.EnsureLargeNumericInput(dTextBox, CChar(e.KeyChar), False)

    End Sub
#End Region


#Region "OK_Click Function"
    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SaveInterface_Method()

    End Sub

    Private Sub SaveInterface_Method()

        ' Enables Finish on whichever page is current when called.
        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub
#End Region
#Region " opBearingFormat_Click(sender as object, e as EventArgs)"
    Private Sub toolType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Type2Radio.Click, Type3Radio.Click, Type0Radio.Click, Type1Radio.Click
        ' Each type radio's Tag holds its label text. A radio with no Tag would throw here.
        Me.labDirType.Text = CType(sender, RadioButton).Tag.ToString
    End Sub
#End Region
 
#Region "txtLinear1_MidDist_LineThick_KeyPress Sub"
    Private Sub Cal12LargerMinor_LineThick_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LinearTextBox.KeyPress, AngularTextBox.KeyPress
        Dim dTextBox As System.Windows.Forms.TextBox
        dTextBox = CType(sender, TextBox)
        ' Setting Handled to True suppresses the typed character, so only keys the helper rejects
        ' are blocked in the two accuracy boxes.
        e.Handled = NativeMethods.EnsureLargeNumericInput(dTextBox, CChar(e.KeyChar))

    End Sub
#End Region

End Class
End Namespace
