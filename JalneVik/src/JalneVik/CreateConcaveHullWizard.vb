' A wizard that builds a concave hull from a chosen feature layer, adds the result to the focus
' map and reports the outcome in a result dialog and a log. The constructor fills the layer list.
' Choosing a layer and an output class enables Next. On the second page, a tolerance enables
' Finish. The Finish handler reads the output target stored by the output-class button, runs the
' checks and the hull creation in order, and always closes the wizard unless an error or a failed
' delete keeps it open.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class CreateConcaveHullWizard

#Region "Private Fields"

    ''' <summary>
    ''' Output target, filled by SelectOutputClass when the output button is clicked. The Finish
    ''' handler reads its name, replace flag, location path, base name and category.
    ''' </summary>
    Private m_ResultShape As App.AppContext.DatasetNameInfo
    Private m_BufferShape As App.AppContext.DatasetNameInfo

#End Region
#Region "Windows Form Designer generated code "
	Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
		'This call is required by the Windows Form Designer.
		InitializeComponent()

        Dim lLayerNames As New Collection
        Dim I As Integer
        lLayerNames = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(129704))
        With lLayerNames
            ' A Nothing result and an empty collection show the same message and close the form
            ' before the user can pick anything.
            If lLayerNames Is Nothing Then
                MsgBox(App.ResourceLoader.ane(203921), , App.ResourceLoader.ane(203980))
                Me.Close()
            ElseIf .Count = 0 Then
                Dim r As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203921), , App.ResourceLoader.ane(203980))
                Me.Close()
                Exit Sub

            Else
                ' The VB Collection is 1-based, so the loop runs from 1 to Count and adds names in
                ' collection order.
                For I = 1 To .Count
                    cmbLay.Items.Add(.Item(I))
                Next

                Me.FirstPage.HelpText = App.ResourceLoader.ane(206830)
                ' Both pages share one help text.
                Me.SecondPage.HelpText = Me.FirstPage.HelpText
            End If
        End With
    End Sub
#End Region
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F1 opens the same help topic as the wizard's Help button.
            Case Keys.F1
                App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.ane(206799))

        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.ane(206799))
    End Sub
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim lResult As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, App.ResourceLoader.ane(203440))
        If lResult = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' Entering the second page sets Finish from the current layer and tolerance at once,
        ' because TextChanged only fires when the tolerance is edited.
        If NewPage Is Me.SecondPage Then
            CheckNextBufferPage()
        End If

    End Sub

    ''' <summary>
    ''' Any exception here, including CDbl on tolerance text that is not a number, lands in the
    ''' Catch. The wizard then stays open and the error message is shown to the user.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick


        ''**************************
        '' Executes the Wizard
        ''**************************
        'Be safe: use try/catch
        Dim AHook As IApplication = App.AppContext.MxApplication
        Dim lMxDocument As IMxDocument = AHook.Document
        ' The focus map of the active document is where the new hull layer is added on success.
        Dim lMap As IMap = lMxDocument.FocusMap
        Dim frm As App.ResultLogoForm = Nothing
        Try
            'define params
            Dim frmTitle As String = Me.Text
            'ShapeIn
            Dim lLayName As String = cmbLay.Text
            ' The layer is looked up by the combo text, so the displayed name must match a layer
            ' in the map.
            Dim lFeatureLayer As IFeatureLayer = App.LayerLookup.GrabLayer(lLayName)
            Dim lFeatureClass As IFeatureClass = lFeatureLayer.FeatureClass
            'BufferOutput
            Dim BufOutName As String = m_ResultShape.fullName
            ' With the replace flag set, the existing class is deleted first. If the delete fails,
            ' the reason is shown in red and the output box is cleared. The wizard stays open so
            ' another target can be chosen.
            If m_ResultShape.classReplace Then
                '"Check if exists...
                If Not App.AppContext.DeleteExistingClass(m_ResultShape.locationPath, m_ResultShape.baseName, m_ResultShape.locationCategory) Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.ane(203465) + m_ResultShape.fullName + App.ResourceLoader.ane(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            'TOLERANCE
            Dim lTol As Double = CDbl(Me.ToleranceTextBox.Text)

            ' One result form serves both the early-exit path and the final report, and the
            ' Finally block disposes it in every case.
            frm = New App.ResultLogoForm
            frm.Text = frmTitle
            Dim lMessage As String = String.Empty
            ' When ew returns False, the text it put in lMessage is shown modally, offset 20
            ' pixels up and left of the wizard. The wizard then closes without building the hull.
            If Not App.KeyTable.ew(lFeatureClass, lMessage, Nothing) Then
                frm.ResultLabel.Text = lMessage
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Me.Owner
                Dim dr As DialogResult = frm.ShowDialog
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            'add to log
            Dim type As String = App.ResourceLoader.ane(155480)
            Dim append As Boolean = True

            ' Appends a log entry under the form title before any processing starts.
            App.DialogHelper.ShowMessage(type, frmTitle, append)
            '*************************************************************************************************
            'check number of features not too high
            '*************************************************************************************************
            If App.KeyTable.gc(App.KeyTable.fc(100, lFeatureClass.FeatureCount(Nothing))) = False Then
                Dim Msg As Boolean = App.NativeMethods.ht(frmTitle)
                'add to log
                type = App.ResourceLoader.ane(54127)
                append = True
                Dim lContinue As Boolean = App.DialogHelper.ShowMessage(type, frmTitle, append)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            '*************************************************************************************************
            'Create the Concave Hull
            '*************************************************************************************************
            Dim lBufferFC As IFeatureClass = App.AppPaths.CreateConcaveHull(lFeatureClass, BufOutName, lTol, lMessage)

            ' Nothing means the hull was not built. If CreateConcaveHull left lMessage empty, a generic text is
            ' shown instead.
            If lBufferFC IsNot Nothing Then
                'add the output to the map
                App.LayerLookup.AddFeatureClassToMap(lBufferFC, lMap)

                ' On success, the new class is already in the map before the result text is set.
                frm.ResultLabel.Text = App.ResourceLoader.ane(137087)
                'add to log
                type = App.ResourceLoader.ane(54127)
                append = True
                Dim lContinue As Boolean = App.DialogHelper.ShowMessage(type, frmTitle, append)

                ' A second call with append False and an empty message ends the log. The same
                ' closing call appears in the feature-count and error exits.
                type = App.ResourceLoader.ane(54036)
                append = False
                Dim mMessage As String = ""
                lContinue = App.DialogHelper.ShowMessage(type, mMessage, append)
            Else
                If lMessage = String.Empty Then
                    frm.ResultLabel.Text = App.ResourceLoader.ane(203690)
                Else
                    frm.ResultLabel.Text = lMessage
                End If
                'add to log
                type = App.ResourceLoader.ane(54021)
                append = True
                Dim lContinue As Boolean = App.DialogHelper.ShowMessage(type, frmTitle, append)

                type = App.ResourceLoader.ane(54036)
                append = False
                Dim sMessage As String = ""
                lContinue = App.DialogHelper.ShowMessage(type, sMessage, append)
            End If
            ' The final dialog opens at the wizard's own top-left with the same owner and is
            ' modal, so the wizard closes only after the user dismisses it.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Me.Owner
            Dim dr2 As DialogResult = frm.ShowDialog

            'end wizard form
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            'show the error and get out
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), Me.Text, True)
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    ''' <summary>
    ''' Selecting a layer reveals the output controls and shows the units of the layer's spatial
    ''' reference. It then re-evaluates Next, since the output may already be chosen.
    ''' </summary>
    Private Sub LayerPoints_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim ShapeLay As IFeatureLayer = App.LayerLookup.GrabLayer(cmbLay.Text)
        Dim lFC As IFeatureClass = ShapeLay.FeatureClass
        ' The feature class is cast to IGeoDataset to reach its spatial reference.
        Dim lgeods As IGeoDataset = lFC
        Dim lProjName As ISpatialReference2 = lgeods.SpatialReference
        Me.SpatialRefLabel.Text = App.NativeMethods.GetUnits(lProjName)
        CheckBufferPage()
    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The output class can only be chosen after a layer is selected. Otherwise a message is
        ' shown and nothing changes.
        If cmbLay.SelectedIndex < 0 Then
            Dim s3 As MsgBoxResult = MsgBox(App.ResourceLoader.ane(205145), , App.ResourceLoader.ane(148))
            Exit Sub
        End If
        Dim doResult As Boolean
        ' When SelectOutputClass returns True it has filled m_ResultShape. Otherwise the output
        ' box is emptied, which keeps Next disabled.
        doResult = App.AppContext.SelectOutputClass(App.ResourceLoader.ane(203880), m_ResultShape, Me)
        If doResult Then
            txtResult.Text = m_ResultShape.fullName
        Else
            txtResult.Text = String.Empty
        End If
        'check the next button
        CheckBufferPage()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output box is non-empty. For example,
    ''' a selected layer with an empty output box leaves Next disabled.
    ''' </summary>
    Private Sub CheckBufferPage()
        Dim myMessage As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim lDouble As Boolean = False
        ' Setting Handled to True drops the typed character, so FilterNumericKey decides which keys the
        ' tolerance box accepts.
        e.Handled = App.NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, lDouble)
    End Sub

    ''' <summary>
    ''' Finish requires a selected layer and non-empty tolerance text. The text is not parsed here,
    ''' so a value such as "0" enables Finish and the number is checked only by CDbl in the Finish
    ''' handler.
    ''' </summary>
    Private Sub CheckNextBufferPage()
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.ToleranceTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Each edit of the tolerance re-evaluates Finish, so clearing the box disables it at once.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToleranceTextBox.TextChanged
        CheckNextBufferPage()
    End Sub
End Class
End Namespace
