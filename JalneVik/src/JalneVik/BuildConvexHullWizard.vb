' Runs a wizard that builds a convex hull feature class from a chosen polygon layer, with an
' optional buffer distance, and adds the result to the focused map. The constructor fills the
' layer list. Choosing a layer and an output dataset enables Next. On the buffer page, the layer
' and tolerance text decide whether Finish is enabled. The output dataset picked by the output
' button is held in stFeatCls_Output, which the finish handler reads to check replacement, name
' the new dataset and build the hull.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class BuildConvexHullWizard
    ''' <summary>
    ''' Filled by GetFeature2Save when the user picks an output. Its fullName, classReplace and
    ''' location fields are read later by the finish handler, so the output button must run before
    ''' Finish.
    ''' </summary>
    Private stFeatCls_Output As App.AppContext.DatasetNameInfo
    Private infeatClass As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        ' The returned Collection is 1-based, which is why the loop below runs from 1 to Count.
        Dim layerx As New Collection
        layerx = App.LayerLookup.getPolygonLayer(App.ResourceLoader.GetString(129704))
        ' A Nothing result and an empty collection both show the same message and close the form
        ' before any layer is listed.
        If layerx Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If layerx.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        For cnx As Integer = 1 To layerx.Count
            LayerComboBox.Items.Add(layerx(cnx))
        Next
        ' Both pages share one help text.
        ResultPage.HelpText = App.ResourceLoader.GetString(205196)
        BufferPage.HelpText = ResultPage.HelpText
    End Sub

#Region "Event Handlers"
    Private Sub BuildConvexHullWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 and the wizard's Help button open the same help topic.
                Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, (App.ResourceLoader.GetString(205116)))
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, (App.ResourceLoader.GetString(205116)))
    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim resp As MsgBoxResult
        resp = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, App.ResourceLoader.GetString(203440))
        If resp = MsgBoxResult.Yes Then Me.Close()
    End Sub
    Private Sub MainWizard_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is re-evaluated only when the event reports BufferPage as the sender.
        Select Case True
            Case sender Is BufferPage
                Call Helper_CheckFinish()
        End Select
    End Sub
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication
        pApp = App.AppContext.MxApplication
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap
        Try
            Dim sFrmTitle As String = Me.Text
            Dim sSelLayer As String = Me.LayerComboBox.Text
            Dim brelativepath As Boolean
            Dim ssaveAs As String = stFeatCls_Output.fullName
            ' When replacing an existing dataset and getContainsDataset returns False, the
            ' description turns red, the result path is cleared and the handler returns with the
            ' wizard still open.
            If stFeatCls_Output.classReplace = True Then
                If App.AppContext.getContainsDataset(stFeatCls_Output.locationPath, stFeatCls_Output.baseName, stFeatCls_Output.locationCategory) = False Then
                    MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & stFeatCls_Output.fullName & App.ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            Dim dbuffer As Double
            brelativepath = BufferCheckBox.Checked
            If BufferCheckBox.Checked = True Then
                dbuffer = Convert.ToDouble(ToleranceTextBox.Text)
            Else
                dbuffer = 0
            End If
            Dim resultForm As App.ResultLogoForm = New App.ResultLogoForm
            resultForm.Text = sFrmTitle
            Dim hullFC As IFeatureClass = Nothing
            Dim slayertoProcess As String = ""
            ' The layer is looked up by the combo's displayed text.
            Dim pFlayer As IFeatureLayer = App.LayerLookup.getFeaturelayer(sSelLayer)
            Dim pFc As IFeatureClass = pFlayer.FeatureClass

            ' A log entry is added before the hull is built, and another after it, recording
            ' success or failure.
            App.DialogHelper.AddToArray(App.ResourceLoader.GetString(155480), sFrmTitle, True)
            hullFC = App.BufferBuilder.getConvexHull(pFc, ssaveAs, dbuffer)
            ' A non-Nothing feature class is added to the focused map and reported as success.
            ' Nothing gives the failure message instead.
            If Not hullFC Is Nothing Then
                App.LayerLookup.add2MAp(hullFC, pMap)
                resultForm.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.AddToArray(App.ResourceLoader.GetString(54127), sFrmTitle, True)
                App.DialogHelper.AddToArray(App.ResourceLoader.GetString(54036), "", False)
            Else
                If slayertoProcess = String.Empty Then
                    resultForm.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = slayertoProcess
                End If
                App.DialogHelper.AddToArray(App.ResourceLoader.GetString(54021), sFrmTitle, True)
                App.DialogHelper.AddToArray(App.ResourceLoader.GetString(54036), "", False)

            End If


            ' The result form opens over the wizard, shares its owner and is modal. The wizard
            ' closes only after the result form is dismissed.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            Dim j4 As DialogResult = resultForm.ShowDialog
            resultForm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception in the finish step, such as a bad distance or a layer lookup failure,
            ' is shown with the wizard's title, and the wizard stays open.
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.

        End Try
    End Sub


#End Region

#Region "Collapsed Project Code"
    ''' <summary>
    ''' Choosing a layer reveals the output controls and sets UnitsLabel from the layer's spatial
    ''' reference, so the buffer distance is read in those units.
    ''' </summary>
    Private Sub Helper_Layer(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        ResultPromptLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim cFc As IFeatureClass = App.LayerLookup.getFeaturelayer(LayerComboBox.Text).FeatureClass
        UnitsLabel.Text = App.NativeMethods.GetUnitsText(CType(CType(cFc, IGeoDataset).SpatialReference, ISpatialReference2))
        Call Helper_CheckControls()
    End Sub

    Private Sub cmd_ResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a layer is selected.
        If LayerComboBox.SelectedIndex < 0 Then
            Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim title As String = App.ResourceLoader.GetString(203880)
        ' If the dialog is not confirmed, the path is cleared, which keeps Next disabled.
        Dim result1 As Boolean = App.AppContext.GetFeature2Save(title, stFeatCls_Output, Me)
        If result1 = True Then
            txtResult.Text = stFeatCls_Output.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Call Helper_CheckControls()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is filled in.
    ''' </summary>
    Private Sub Helper_CheckControls()
        Dim ssave As String = String.Empty

        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub ParamTxt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        ' RejectKey decides whether the keystroke is suppressed, and Handled = True drops it from
        ' the box.
        eventArgs.Handled = App.NativeMethods.RejectKey(CType(eventSender, System.Windows.Forms.TextBox), eventArgs.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the tolerance text is not empty. The
    ''' buffer checkbox state does not change this rule.
    ''' </summary>
    Private Sub Helper_CheckFinish()
        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            If ToleranceTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False

            Else
                MainWizard.CurrentPage.FinishEnabled = True
            End If

        End If


    End Sub

    ''' <summary>
    ''' Each edit of the tolerance re-evaluates Finish.
    ''' </summary>
    Private Sub Param1Txt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceTextBox.TextChanged
        Call Helper_CheckFinish()
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        eventArgs.Handled = App.NativeMethods.RejectKey(CType(eventSender, System.Windows.Forms.TextBox), eventArgs.KeyChar, False)
    End Sub

    ''' <summary>
    ''' The distance controls show or hide with the checkbox. Finish is re-evaluated only when the
    ''' box is unchecked.
    ''' </summary>
    Private Sub chkBuffer_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BufferCheckBox.CheckedChanged
        If BufferCheckBox.Checked = True Then
            labBuffer.Visible = True
            UnitsLabel.Visible = True
            ToleranceTextBox.Visible = True
        Else
            labBuffer.Visible = False
            UnitsLabel.Visible = False
            ToleranceTextBox.Visible = False
            Call Helper_CheckFinish()
        End If
    End Sub

#End Region

End Class
End Namespace
