' Runs a wizard that converts the features of one chosen layer to 3D, using a second layer of
' another kind and an output dataset the user picks. The constructor fills the two layer combo
' boxes and closes the form if either lookup gives nothing. Every selection change and the output
' picker call wizTester, which turns Finish on or off. Finish deletes an existing output when
' replacement was chosen, runs the conversion, reports the outcome in a separate dialog and closes
' the wizard. m_outputDataset carries the picked output from cmdResultShape_Click to Finish.
Namespace JalneVik
Public Class FeaturesTo3DWizard

#Region "Private members"
    ''' <summary>
    ''' Set by SelectOutputDataset in cmdResultShape_Click. Finish reads its full name, replace flag
    ''' and location from it. Finish can only be enabled after a successful pick has put the name in
    ''' txtResult.
    ''' </summary>
    Dim m_outputDataset As App.AppContext.DatasetNameInfo
#End Region

#Region "Constructor"

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim layerNames As New Collection()
        Dim layerKind As String = App.ResourceLoader.GetString(111004)
        layerNames = App.LayerLookup.GetLayerNames(layerKind)

        ' A missing list and an empty list show the same message. A missing list returns at once,
        ' while an empty list skips the Else branch, so neither combo is filled.
        If layerNames Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(312998), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Return
        End If

        If layerNames.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(312998), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
        Else
            For i = 1 To layerNames.Count
                cmbLay.Items.Add(layerNames(i))
            Next

            ' The second combo is filled from layers of a different kind. Its missing and empty
            ' cases are checked the same way, with their own message.
            layerNames = App.LayerLookup.GetLayerNamesByKind(App.ResourceLoader.GetString(130064))
            If layerNames Is Nothing Then
                MsgBox(App.ResourceLoader.GetString(313073), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
                Me.Close()
                Return
            End If

            If layerNames.Count = 0 Then
                MsgBox(App.ResourceLoader.GetString(313073), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
                Me.Close()
                Return
            End If

            For i = 1 To layerNames.Count
                cmbLay1.Items.Add(layerNames(i))
            Next

            ' Help text is set only when both combos were filled.
            IntroPage.HelpText = App.ResourceLoader.GetString(313148)
        End If
    End Sub

#End Region

#Region "Form related events"

    Private Sub FeaturesTo3DWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(312965))
        End Select

    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(312965))
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim Ans As Microsoft.VisualBasic.MsgBoxResult
        Ans = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, App.ResourceLoader.GetString(203440))
        ' Any answer other than Yes keeps the wizard open.
        If Not Ans = MsgBoxResult.Yes Then Return
        Me.Close()
    End Sub
   
    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub


    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap
        Try
            Dim CallWizardTitle As String = Me.Text
            Dim LayerFromName As String = cmbLay.Text

            Dim LayerFrom1Name As String = cmbLay1.Text
            Dim newShapeName As String = m_outputDataset.fullName
            ' The old dataset must be removed before the conversion writes under the same name. If
            ' removal fails, the description turns red and the output text is cleared. wizTester
            ' then disables Finish, so the user has to pick an output again.
            If m_outputDataset.classReplace Then
                If Not App.AppContext.DeleteDataset(m_outputDataset.locationPath, m_outputDataset.baseName, m_outputDataset.locationCategory) Then
                    MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & m_outputDataset.fullName & App.ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    wizTester()
                    Return
                End If
            End If

            ' The data source is looked up from the second layer's name, not the first.
            Dim layerSource As String = App.LayerLookup.GetLayerSource(LayerFrom1Name)

            Dim message As String = String.Empty
            Dim f As New App.ResultLogoForm()

            f.Text = CallWizardTitle

            App.DialogHelper.WriteStatus(App.ResourceLoader.GetString(155480), CallWizardTitle, True)

            ' The converter gets both layer names, the output name, the source and the focused
            ' map. If it fails and message is still empty, a generic resource string is shown in
            ' its place.
            If App.Interpolator.ConvertFeaturesTo3D(LayerFromName, LayerFrom1Name, newShapeName, layerSource, pMap, message) Then
                f.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.WriteStatus(App.ResourceLoader.GetString(54127), CallWizardTitle, True)
                App.DialogHelper.WriteStatus(App.ResourceLoader.GetString(54036), "", False)
            Else
                If message = String.Empty Then
                    f.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    f.ResultLabel.Text = message
                End If
                App.DialogHelper.WriteStatus(App.ResourceLoader.GetString(54021), CallWizardTitle, True)
                App.DialogHelper.WriteStatus(App.ResourceLoader.GetString(54036), "", False)
            End If

            ' The result dialog opens over the wizard's top-left corner and takes the wizard's
            ' owner. It is shown modally before the wizard closes.
            f.StartPosition = FormStartPosition.Manual
            f.Left = Me.Left
            f.Top = Me.Top
            f.Owner = Me.Owner
            f.ShowDialog()
            f.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Makes the same final status call as the normal paths, then shows the error. The
            ' wizard stays open so the user can retry.
            App.DialogHelper.WriteStatus(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

#End Region

#Region "Control Events"

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pCollection As New Collection()

        ' The second-layer and output controls stay hidden until a first layer is chosen, so the
        ' form reveals its steps one at a time.
        labS1.Visible = True
        cmbLay1.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        wizTester()

    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        wizTester()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output cannot be chosen before a source layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Return
        End If

        Dim wizTitle As String = App.ResourceLoader.GetString(203880)
        ' A cancelled or failed pick clears the text box, and the following wizTester call then
        ' disables Finish.
        If App.AppContext.SelectOutputDataset(wizTitle, m_outputDataset, Me) Then
            txtResult.Text = m_outputDataset.fullName
        Else
            txtResult.Text = String.Empty
        End If
        wizTester()
    End Sub

    Private Sub txtResults_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim ss As TextBox = sender
        ' RejectKey decides whether to swallow the keystroke. Setting Handled to True drops the
        ' character from the text box.
        e.Handled = App.NativeMethods.RejectKey(ss, e.KeyChar, False)
    End Sub
#End Region

#Region "Test Wizard Page"
    'test if we can enable or not Finish button
    Private Sub wizTester()
        Dim message As String = String.Empty
        ' The checks run in order, and the first one that fails disables Finish and returns. For
        ' example, with both layers selected but txtResult empty, the third check disables Finish.
        ' Only when all three pass is Finish enabled.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If

        If cmbLay1.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If

        'if we arrive here
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

#End Region

End Class
End Namespace
