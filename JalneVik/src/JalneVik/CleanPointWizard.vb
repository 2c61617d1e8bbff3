' A two-page wizard form gathers an input layer, an output feature class and an optional overlap
' feature class, then runs App.OutputBuilder.CleanPoints and adds what it returns to the focus
' map. The two DatasetNameInfo fields are filled through App.AppContext.SelectOutputClass by the
' picker buttons and read later by the Finish handler. The order of use is: pick a layer, pick an
' output, and optionally turn on overlaps and pick an overlap target. UpdateNextEnabled and
' UpdateFinishEnabled keep the wizard buttons in step with these choices. A status window is shown
' during the run, and a result form is shown modally at the end.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

Namespace JalneVik
    Public Class CleanPointWizard

        ''' <summary>
        ''' Main output target, set by SelectOutputClass in cmdResultShape_Click; Finish reads its
        ''' fullName, classReplace and location fields.
        ''' </summary>
        Private m_outputFeatureClass As App.AppContext.DatasetNameInfo
        ''' <summary>
        ''' Overlap output target, set by SelectOutputClass in cmdOverlapShape_Click and read by
        ''' Finish only when OverlapsCheckBox is checked.
        ''' </summary>
        Private fcResultTempFullName As App.AppContext.DatasetNameInfo

        Public Sub New()

            ' Pumps pending window messages before the designer builds the controls.
            System.Windows.Forms.Application.DoEvents()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.

            Dim colFLayers As New Collection

            ' Fills a Collection with the layers that match a shape type string read from the
            ' resource table.
            colFLayers = App.LayerLookup.GetLayersByShapeType(App.ResourceLoader.GetString(16459))
            ' A Nothing result and an empty collection both show the same message and stop setup,
            ' so the combo box stays empty.
            If colFLayers Is Nothing Then
                Me.Close()
                Dim i As MsgBoxResult
                i = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
                Exit Sub
            End If

            If colFLayers.Count = 0 Then
                Me.Close()
                Dim k As MsgBoxResult
                k = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
                Exit Sub
            Else
                Dim j As Integer
                ' VB Collection items are 1-based, so the loop runs from 1 to Count.
                For j = 1 To colFLayers.Count
                    LayerComboBox.Items.Add(colFLayers.Item(j))
                Next
            End If

            ' Both pages share one help text.
            FirstPage.HelpText = App.ResourceLoader.GetString(51062)
            SecondPage.HelpText = FirstPage.HelpText
        End Sub

        ''' <summary>
        ''' F1 opens the same help topic as the wizard's Help button; the window handle is passed as
        ''' an Int32 to the native help call.
        ''' </summary>
        Private Sub CleanPointWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                Case Keys.F1
                    App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(263474))
            End Select
        End Sub

        Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
            Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(263474))
        End Sub

        ''' <summary>
        ''' The form closes only when the user answers Yes; No leaves every choice in place.
        ''' </summary>
        Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
            Dim i As MsgBoxResult
            i = MsgBox(App.ResourceLoader.GetString(203355), vbYesNo + vbQuestion, App.ResourceLoader.GetString(203440))

            If i = MsgBoxResult.Yes Then
                Me.Close()
            End If

        End Sub

        ''' <summary>
        ''' Leaving the second page re-evaluates Finish so it matches the current overlap settings.
        ''' </summary>
        Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
            ' if you leave the page in which you decide if you generate overlap fc
            If page Is SecondPage Then
                UpdateFinishEnabled()
            End If
        End Sub

        Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick

            Dim pApp As IApplication = App.AppContext.MxApplication
            Dim pMxDocument As IMxDocument = pApp.Document
            Dim pMap As IMap = pMxDocument.FocusMap


            Try
                ' The form caption doubles as the tool name in the result form and status window.
                Dim toolName As String = Me.Text
                Dim idxFLayers As String = LayerComboBox.Text
                Dim outputName As String = m_outputFeatureClass.fullName

                ' A target marked for replacement must pass CanReplaceClass. Otherwise the
                ' description turns red, the output text is cleared and nothing runs, so the user
                ' must pick the output again.
                If m_outputFeatureClass.classReplace Then
                    If Not App.AppContext.CanReplaceClass(m_outputFeatureClass.locationPath, m_outputFeatureClass.baseName, m_outputFeatureClass.locationCategory) Then
                        MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & m_outputFeatureClass.fullName & App.ResourceLoader.GetString(203500)
                        MainWizard.labDescription.ForeColor = Color.Red
                        txtResult.Text = ""
                        Exit Sub
                    End If
                End If

                Dim flagOver As Boolean

                Dim nameOverTemp As String

                If OverlapsCheckBox.Checked = True Then
                    flagOver = True
                    nameOverTemp = fcResultTempFullName.fullName
                Else
                    flagOver = False
                    nameOverTemp = ""
                End If

                ' This check runs only when overlaps are on, so an overlap target marked for
                ' replacement is left alone when overlaps are off.
                If flagOver = True AndAlso fcResultTempFullName.classReplace Then
                    If Not App.AppContext.CanReplaceClass(fcResultTempFullName.locationPath, fcResultTempFullName.baseName, fcResultTempFullName.locationCategory) Then
                        MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & fcResultTempFullName.fullName & App.ResourceLoader.GetString(203500)
                        MainWizard.labDescription.ForeColor = Color.Red

                        txtResult.Text = ""
                        Exit Sub
                    End If
                End If

                Dim messFin As String = String.Empty
                Dim formFinish As New App.ResultLogoForm
                formFinish.Text = toolName
                Dim clearOutputFC As IFeatureClass = Nothing
                ' Obtain input layer
                Dim FLayers As IFeatureLayer
                ' The input layer is found again by the name shown in the combo box, not by the
                ' stored item.
                FLayers = App.LayerLookup.FindLayer(idxFLayers)

                Dim inputFLayer As IFeatureClass = FLayers.FeatureClass
                Dim pOverFC As IFeatureClass = Nothing
                ' CheckFeatureClass may write a message into messFin. On failure, that message is
                ' shown in the result form, placed 20 pixels up and left of the wizard, and the
                ' wizard closes without running.
                If App.KeyTable.CheckFeatureClass(inputFLayer, messFin, Nothing) = False Then
                    formFinish.ResultLabel.Text = messFin
                    formFinish.StartPosition = FormStartPosition.Manual
                    formFinish.Left = Me.Left - 20
                    formFinish.Top = Me.Top - 20
                    formFinish.Owner = Me.Owner
                    formFinish.ShowDialog()
                    formFinish.Dispose()

                    Me.Close()
                    Me.Finalize()
                    Exit Sub
                End If
                Dim partScreen As String = App.ResourceLoader.GetString(155480)
                Dim showInfoMode As Boolean = True
                ' The status window opens before the feature-count check, so the limit path and
                ' every later path must update it again.
                Dim stepOK As Boolean = App.DialogHelper.ShowStatus(partScreen, toolName, showInfoMode)

                ' Num of Features to selection check
                If App.KeyTable.IsAllowed(App.KeyTable.EvaluateLimit(100, inputFLayer.FeatureCount(Nothing))) = False Then

                    Dim limitShown As Boolean = App.NativeMethods.ShowLimitMessage(toolName)
                    partScreen = App.ResourceLoader.GetString(54127)
                    showInfoMode = True
                    stepOK = App.DialogHelper.ShowStatus(partScreen, toolName, showInfoMode)
                    App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)

                    formFinish.Dispose()
                    Me.Close()
                    Me.Finalize()
                    Exit Sub
                End If


                ' CleanPoints receives the overlap flag and name, may set pOverFC, and returns the
                ' cleaned class or Nothing.
                clearOutputFC = App.OutputBuilder.CleanPoints(inputFLayer, outputName, flagOver, nameOverTemp, pOverFC)

                ' There are three outcomes: success adds the layers; Nothing with an empty messFin
                ' shows a generic message; Nothing with a non-empty messFin shows the text left by
                ' CheckFeatureClass, since CleanPoints does not receive messFin.
                If Not clearOutputFC Is Nothing Then

                    App.LayerLookup.AddFeatureClassToMap(clearOutputFC, pMap)

                    ' The overlap class is added only when overlaps were requested and CleanPoints
                    ' actually produced one.
                    If flagOver = True Then
                        If Not pOverFC Is Nothing Then
                            App.LayerLookup.AddFeatureClassToMap(pOverFC, pMap)
                        End If
                    End If

                    formFinish.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                    partScreen = App.ResourceLoader.GetString(54127)
                    showInfoMode = True
                    stepOK = App.DialogHelper.ShowStatus(partScreen, toolName, showInfoMode)

                    ' Each branch ends the status display with the same call, an empty title and
                    ' False, that the limit path and the Catch block use.
                    partScreen = App.ResourceLoader.GetString(54036)
                    showInfoMode = False
                    Dim curSat As Boolean = App.DialogHelper.ShowStatus(partScreen, "", showInfoMode)


                ElseIf messFin = String.Empty Then
                    formFinish.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                    partScreen = App.ResourceLoader.GetString(54021)
                    showInfoMode = True
                    stepOK = App.DialogHelper.ShowStatus(partScreen, toolName, showInfoMode)

                    partScreen = App.ResourceLoader.GetString(54036)
                    showInfoMode = False
                    Dim curSat As Boolean = App.DialogHelper.ShowStatus(partScreen, "", showInfoMode)

                Else
                    formFinish.ResultLabel.Text = messFin
                    partScreen = App.ResourceLoader.GetString(54021)
                    showInfoMode = True
                    stepOK = App.DialogHelper.ShowStatus(partScreen, toolName, showInfoMode)

                    partScreen = App.ResourceLoader.GetString(54036)
                    showInfoMode = False
                    Dim curSat As Boolean = App.DialogHelper.ShowStatus(partScreen, "", showInfoMode)

                End If

                ' The result form opens at the wizard's own position, and the wizard closes after
                ' the user dismisses it.
                formFinish.StartPosition = FormStartPosition.Manual
                formFinish.Left = Me.Left
                formFinish.Top = Me.Top
                formFinish.Owner = Me.Owner
                formFinish.ShowDialog()
                formFinish.Dispose()
                Me.Close()
                Me.Finalize()

            Catch ex As Exception
                ' On an exception, the status display is ended first, then the message is shown,
                ' and the wizard stays open.
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
                MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
            Finally
                ' This runs on every exit, including the early Exit Sub paths.
                ' The document and map references are shared with the host and are left for it to manage.
            End Try

        End Sub

        ''' <summary>
        ''' Choosing a layer reveals the output picker, its text box and its label, then re-checks
        ''' Next.
        ''' </summary>
        Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
            cmdResultShape.Visible = True
            txtResult.Visible = True
            Status1Label.Visible = True

            UpdateNextEnabled()
        End Sub

        Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

            ' An output cannot be chosen until a layer is selected.
            If LayerComboBox.SelectedIndex < 0 Then
                Dim msg As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            Dim nameTitle As String = App.ResourceLoader.GetString(203880)
            ' When the picker is cancelled, the output text is cleared, which disables Next below.
            If App.AppContext.SelectOutputClass(nameTitle, m_outputFeatureClass, Me) = True Then
                txtResult.Text = m_outputFeatureClass.fullName
            Else
                txtResult.Text = String.Empty
            End If

            UpdateNextEnabled()

        End Sub


        ''' <summary>
        ''' Next is enabled on the current page only when a layer is selected and the output text is
        ''' not empty.
        ''' </summary>
        Private Sub UpdateNextEnabled()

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

        ''' <summary>
        ''' Toggling overlaps shows or hides the overlap picker controls, then re-checks Finish
        ''' because the overlap name becomes required or not.
        ''' </summary>
        Private Sub OverlapsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverlapsCheckBox.CheckedChanged
            If OverlapsCheckBox.Checked = True Then
                OverlapsTextBox.Visible = True
                cmdOverlapShape.Visible = True
                labOverlaps.Visible = True
            Else
                OverlapsTextBox.Visible = False
                cmdOverlapShape.Visible = False
                labOverlaps.Visible = False
            End If

            UpdateFinishEnabled()
        End Sub

        Private Sub cmdOverlapShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOverlapShape.Click

            Dim nameTitle As String = App.ResourceLoader.GetString(263503)
            If App.AppContext.SelectOutputClass(nameTitle, fcResultTempFullName, Me) = True Then
                OverlapsTextBox.Text = fcResultTempFullName.fullName
            End If

            ' An overlap name equal to the main output name shows a red warning but leaves Finish
            ' as UpdateFinishEnabled decides.
            If OverlapsTextBox.Text = txtResult.Text Then
                MainWizard.labDescription.Text = App.ResourceLoader.GetString(263562)
                MainWizard.labDescription.ForeColor = Color.Red
            End If

            UpdateFinishEnabled()

        End Sub


        ''' <summary>
        ''' Finish is disabled only when overlaps are checked and no overlap name is set; with
        ''' overlaps unchecked, it is always enabled.
        ''' </summary>
        Private Sub UpdateFinishEnabled()

            If OverlapsCheckBox.Checked = True Then
                If OverlapsTextBox.Text = String.Empty Then

                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
            MainWizard.CurrentPage.FinishEnabled = True


        End Sub

    End Class
End Namespace
