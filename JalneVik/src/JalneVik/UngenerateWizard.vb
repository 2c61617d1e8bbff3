' Runs a wizard that exports a polygon layer from the current map to a text file through
' BufferBuilder.CoverageToExcel. The constructor fills the layer combo box. Choosing a layer or an
' output path calls Wizard_PageChanged, which gates Next. Leaving the second page calls
' Wizard_PageFinishedChanged, which gates Finish. Finish reads the options from the controls, runs
' the export, logs the outcome through DialogHelper.LogToolInit and shows it in a ResultLogoForm.
' If an exception occurs, it is logged and reported in a message box instead.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports App
Namespace JalneVik
Public Class UngenerateWizard
    Private pSourceInfo As AppContext.DatasetNameInfo
    Private pTargetInfo As AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim cIncr As Integer
        Dim layerNames As New Collection
        Dim answer As MsgBoxResult
        ' A Nothing result and an empty collection both show the same message, and Exit Sub leaves
        ' the constructor with the combo box unfilled.
        layerNames = LayerLookup.FillPolygonLayers(ResourceLoader.ReturnString(111004))
        If layerNames Is Nothing Then
            MsgBox(ResourceLoader.ReturnString(203921), , ResourceLoader.ReturnString(203980))
            Me.Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            answer = MsgBox(ResourceLoader.ReturnString(203921), , ResourceLoader.ReturnString(203980))
            Me.Close()
            Exit Sub
        End If
        ' A VB Collection is 1-based, so with three layers the loop adds items 1, 2 and 3 in the
        ' order returned.
        For cIncr = 1 To layerNames.Count
            cmbLay.Items.Add(layerNames.Item(cIncr))
        Next
        FirstPage.HelpText = ResourceLoader.ReturnString(248610)
        ' Both wizard pages share the same help text.
        SecondPage.HelpText = FirstPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same WinHelp topic as the wizard's Help button below.
    ''' </summary>
    Private Sub UngenerateWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.WinHelp(Me.Handle.ToInt32, ResourceLoader.ReturnString(248534))
        End Select
    End Sub

    Private Sub Wizard_HelpClick() Handles Wizard.HelpClick
        HelpNative.WinHelp(Me.Handle.ToInt32, ResourceLoader.ReturnString(248534))
    End Sub

    Private Sub Wizard_CancelClick() Handles Wizard.CancelClick
        ' The wizard closes only on a Yes answer; No leaves every entry in place.
        Dim iRet As MsgBoxResult = MsgBox(ResourceLoader.ReturnString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.ReturnString(203440))
        If iRet = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only moving on from SecondPage re-checks Finish; moving on from any other page does nothing
    ''' here.
    ''' </summary>
    Private Sub Wizard_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles Wizard.OnMoveNext
        If sender Is SecondPage Then Wizard_PageFinishedChanged()
    End Sub

    Private Sub Wizard_FinishClick() Handles Wizard.FinishClick
        Dim pMxDoc As IMxDocument
        Dim pApp As IApplication
        Dim pMap As IMap
        Dim sWinTxt As String
        Dim sFileOutput As String
        Dim sLayerName As String
        Dim sFileOutput1 As String
        Dim sSeparator As String
        Dim bIncludeEnvelope As Boolean
        Dim bAttributesList As Boolean
        Dim bFromLayer As Boolean
        Dim pInputFC As IFeatureClass
        Dim pLay As IFeatureLayer

        pApp = AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim frm As ResultLogoForm = Nothing
        Try
            sWinTxt = Me.Text
            sLayerName = cmbLay.Text
            sFileOutput1 = txtResult.Text
            bAttributesList = AttributeCheck.Checked
            bIncludeEnvelope = EnvelopeCheck.Checked
            ' Comma wins if checked, then space; when neither radio is checked, tab is the
            ' default.
            If CommaRadio.Checked = True Then
                sSeparator = ","
            ElseIf SpaceRadio.Checked = True Then
                sSeparator = " "
            Else
                sSeparator = vbTab
            End If
            If DataRadio.Checked = True Then
                bFromLayer = True
            Else
                bFromLayer = False
            End If
            sFileOutput = String.Empty
            frm = New ResultLogoForm
            frm.Text = sWinTxt
            ' The layer is looked up by the text shown in the combo box, and its feature class is
            ' what gets exported.
            pLay = LayerLookup.FindLayer(sLayerName)
            pInputFC = pLay.FeatureClass
            Dim sMsg As String = ResourceLoader.ReturnString(155480)
            DialogHelper.LogToolInit(sMsg, sWinTxt, True)
            ' Writes to the path typed or browsed into txtResult and reports success as a Boolean.
            Dim exported As Boolean = BufferBuilder.CoverageToExcel(pInputFC, sFileOutput1, bIncludeEnvelope, bAttributesList, bFromLayer, sSeparator, pMap)
            If exported = True Then
                frm.ResultLabel.Text = ResourceLoader.ReturnString(137087)
                sMsg = ResourceLoader.ReturnString(54127)
                DialogHelper.LogToolInit(sMsg, sWinTxt, True)
                sMsg = ResourceLoader.ReturnString(54036)
                DialogHelper.LogToolInit(sMsg, "", False)
            Else
                ' sFileOutput is set only to String.Empty in this method, so a failed export
                ' always shows the resource message.
                If sFileOutput = String.Empty Then
                    frm.ResultLabel.Text = ResourceLoader.ReturnString(203690)
                Else
                    frm.ResultLabel.Text = sFileOutput
                End If
                ' Both outcomes log a result message under the window title, then a closing entry
                ' with an empty title and a False flag.
                sMsg = ResourceLoader.ReturnString(54021)
                DialogHelper.LogToolInit(sMsg, sWinTxt, True)
                sMsg = ResourceLoader.ReturnString(54036)
                DialogHelper.LogToolInit(sMsg, "", False)
            End If
            ' Places the result form at the wizard's top-left corner with the same owner, so it
            ' opens over the same host window.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Me.Owner
            ' ShowDialog blocks until the result form is dismissed, and only then does the wizard
            ' close.
            Dim iRet As DialogResult = frm.ShowDialog()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On an exception the wizard stays open so the user can change the inputs and retry.
            DialogHelper.LogToolInit(ex.Message, Me.Text, True)
            DialogHelper.LogToolInit(ResourceLoader.ReturnString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            ' These run on every path, including when the export throws.
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeature As IFeatureClass
        Dim pLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef2 As ISpatialReference2
        ' The output label, path box and browse button stay hidden until a layer is chosen.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        pLayer = LayerLookup.FindLayer(cmbLay.Text)
        pFeature = pLayer.FeatureClass
        pGeoDataset = pFeature
        pSpatRef2 = pGeoDataset.SpatialReference
        ' Re-checks Next, because a path may already be entered.
        Wizard_PageChanged()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click
        ' Browsing needs a layer first; otherwise a message is shown and Next is left unchanged.
        If cmbLay.SelectedIndex < 0 Then
            'there isn't layer selected
            MsgBox(ResourceLoader.ReturnString(205145), , ResourceLoader.ReturnString(148))
            Exit Sub
        Else
            ' Whatever path showsave returns goes into txtResult, and Wizard_PageChanged then
            ' enables Next only if it is not empty.
            txtResult.Text = AppContext.showsave(ResourceLoader.ReturnString(248577), Me)
        End If
        Wizard_PageChanged()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult is not empty; for example, a
    ''' chosen layer with a blank path keeps Next disabled.
    ''' </summary>
    Private Sub Wizard_PageChanged()
        Dim sMsg As String
        sMsg = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf txtResult.Text = String.Empty Then
            Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Wizard.CurrentPage.NextEnabled = True
        End If
    End Sub
    ''' <summary>
    ''' Finish depends only on a layer being selected, not on the output path.
    ''' </summary>
    Private Sub Wizard_PageFinishedChanged()
        If cmbLay.SelectedIndex < 0 Then
            Wizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Wizard.CurrentPage.FinishEnabled = True
        End If
    End Sub
End Class
End Namespace
