' A wizard form lets the user pick a feature layer, enter linear and angle precision and a no-data
' value, and choose between the same dataset or a new one, then runs
' App.FeatureClassBuilder.ZCharacteristic and reports the outcome in a result form. The
' constructor fills the layer list. The input and option handlers call updateButtons, which
' decides whether Finish is enabled. The Finish handler reads the controls, checks the fields and
' the block size, runs the builder, writes start and end log entries, adds any new layer to the
' focus map and closes the wizard. m_saveAs is set by the save-as dialog and read at Finish.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Location
Imports NorlaTro

Namespace JalneVik
Public Class ZCharsWizard
    ''' <summary>
    ''' Filled by ShowSaveAsDlg in cmdResultShape_Click; Finish reads it only when NewOptionButton
    ''' is checked, and updateButtons then requires txtResult, which mirrors its fullName, to be
    ''' non-empty.
    ''' </summary>
    Private m_saveAs As App.AppContext.DatasetNameInfo

    Sub New()

        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Modify the initial page of the wizard
        Dim i As Integer
        Dim layerNames As New Collection
        ' The returned Collection replaces the one created above, so the wizard only ever lists
        ' what GetLayerList returns.
        layerNames = App.LayerLookup.GetLayerList(App.ResourceLoader.GetString(9338))

        ' A null list and an empty list get the same message and Close, and Exit Sub skips filling
        ' the combo box and setting the help text.
        If layerNames Is Nothing Then
            Dim Response As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            Dim Response As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If

        ' VB Collection indices start at 1, so the loop runs from 1 to Count.
        For i = 1 To layerNames.Count
            LayerComboBox.Items.Add(layerNames.Item(i))
        Next
        MainPage.HelpText = App.ResourceLoader.GetString(300413)

    End Sub
    Private Sub ZCharsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim KeyCode As Integer = e.KeyCode
        Select Case KeyCode
            Case Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the Help button.
                App.HelpNative.ShowHelp(Me.Handle.ToInt32, "Classification.htm")
        End Select
    End Sub
    Private Sub Wizard1_CancelClick() Handles WizardHost.CancelClick
        ' Cancel asks for confirmation first; answering No leaves the wizard open with its inputs
        ' intact.
        Dim Response As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, App.ResourceLoader.GetString(203440))
        If Response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles WizardHost.OnMoveNext

    End Sub
    Private Sub Wizard1_HelpClick() Handles WizardHost.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, "Classification.htm")
    End Sub
    Private Sub Wizard1_FinishClick() Handles WizardHost.FinishClick

        Dim pApp As IApplication
        Dim pDoc As IMxDocument
        Dim pMap As IMap

        pApp = App.AppContext.MxApplication
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Try

            'get values from dialogs
            Dim wTitle As String = Me.Text
            Dim inLay As String = LayerComboBox.Text
            ' The text is converted implicitly; Finish is only enabled after updateButtons has
            ' seen non-empty text that CInt turns into a nonzero value.
            Dim linearPrecision As Integer = LinearTextBox.Text
            Dim anglePrecision As Integer = AngleTextBox.Text

            Dim noDataValue As Double
            ' Text that is not numeric falls back to 999999, though updateButtons already requires
            ' NoDataTextBox to parse as a Double.
            If IsNumeric(NoDataTextBox.Text) Then
                noDataValue = NoDataTextBox.Text
            Else : noDataValue = 999999

            End If
            Dim createNewDataset As Boolean = NewOptionButton.Checked
            Dim outLay As String = ""
            If (createNewDataset = True) Then
                outLay = m_saveAs.fullName
                ' With classReplace set, the target must already exist; if RasterExist returns
                ' False, the message is shown in red and txtResult is cleared so updateButtons
                ' disables Finish, and the wizard stays open.
                If (m_saveAs.classReplace = True) Then
                    If (App.AppContext.RasterExist(m_saveAs.locationPath, m_saveAs.baseName, m_saveAs.locationCategory) = False) Then
                        WizardHost.labDescription.Text = App.ResourceLoader.GetString(203465) & m_saveAs.fullName & App.ResourceLoader.GetString(203500)
                        WizardHost.labDescription.ForeColor = Color.Red
                        txtResult.Text = ""
                        updateButtons()
                        Exit Sub
                    End If
                End If
            End If

            Dim outSt2 As String = String.Empty
            ' Each exit inside the Try body disposes this form, whether or not it is shown.
            Dim fStats2 As New App.ResultLogoForm()

            fStats2.Text = wTitle
            Dim pRCurr As IFeatureClass = Nothing

            'gets the feature class from the selected layer
            Dim pFL As IFeatureLayer = App.LayerLookup.GetFeatureLayer(inLay)
            Dim pFC As IFeatureClass = pFL.FeatureClass

            ' ValidFields writes its message into outSt2; on False that message is shown and the
            ' wizard closes without running the builder.
            If (App.KeyTable.ValidFields(pFC, outSt2, Nothing) = False) Then

                fStats2.ResultLabel.Text = outSt2
                fStats2.StartPosition = FormStartPosition.Manual
                fStats2.Left = Me.Left - 20
                fStats2.Top = Me.Top - 20
                fStats2.Owner = Me.Owner

                Dim I1 As DialogResult = fStats2.ShowDialog
                fStats2.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim attr As String = App.ResourceLoader.GetString(155480)
            Dim am As Boolean = True
            ' Start entry in the log, tagged with the wizard title.
            Dim checkLog As Boolean = App.DialogHelper.WriteLog(attr, wTitle, am)
            'check  layer and block size

            If (App.KeyTable.CheckBlockSize(App.KeyTable.ofBlockSize(100, pFC.FeatureCount(Nothing))) = False) Then
                Dim delTheme As Boolean = App.NativeMethods.delQualityThemeTL(wTitle)
                Dim errStr As String = App.ResourceLoader.GetString(54127)
                am = True
                Dim V0log As Boolean = App.DialogHelper.WriteLog(errStr, wTitle, am)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
                fStats2.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' pRCurr is passed empty and is expected back as the new feature class when
            ' createNewDataset is True; outLay stays "" in same-dataset mode.
            Dim success As Boolean = App.FeatureClassBuilder.ZCharacteristic(pFC, createNewDataset, outLay, pRCurr, wTitle, linearPrecision, anglePrecision, noDataValue)
            Dim msgStr As String
            Dim emptyStr As String

            If success = True Then
                fStats2.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                If (createNewDataset = True) Then
                    ' A new dataset that comes back as Nothing is logged as a failure, and the
                    ' handler returns without showing the result form or closing the wizard.
                    If Not (pRCurr Is Nothing) Then
                        App.LayerLookup.PutQualityLayerOnTOCDisplay(pRCurr, pMap)
                    Else
                        fStats2.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                        msgStr = App.ResourceLoader.GetString(54021)
                        am = True
                        Dim V1log As Boolean = App.DialogHelper.WriteLog(msgStr, wTitle, am)
                        msgStr = App.ResourceLoader.GetString(54036)
                        emptyStr = ""
                        am = False
                        App.DialogHelper.WriteLog(msgStr, emptyStr, am)
                        fStats2.Dispose()
                        Exit Sub
                    End If
                End If
                ' Each logged outcome is a pair: a status entry tagged with the title, then entry
                ' 54036 with an empty title and am False.
                msgStr = App.ResourceLoader.GetString(54127)
                am = True
                App.DialogHelper.WriteLog(msgStr, wTitle, am)
                msgStr = App.ResourceLoader.GetString(54036)
                emptyStr = ""
                am = False
                Dim V2log As Boolean = App.DialogHelper.WriteLog(msgStr, emptyStr, am)
            Else
                ' outSt2 holds any message from ValidFields; when it is empty the generic failure
                ' text is shown instead.
                If (outSt2 = String.Empty) Then
                    fStats2.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    fStats2.ResultLabel.Text = outSt2
                End If
                msgStr = App.ResourceLoader.GetString(54021)
                am = True
                Dim V3log As Boolean = App.DialogHelper.WriteLog(msgStr, wTitle, am)
                msgStr = App.ResourceLoader.GetString(54036)
                emptyStr = ""
                am = False
                Dim V4log As Boolean = App.DialogHelper.WriteLog(msgStr, emptyStr, am)
            End If


            ' The result form opens at the wizard's own position under the same owner, and the
            ' wizard closes once it is dismissed.
            fStats2.StartPosition = FormStartPosition.Manual
            fStats2.Left = Me.Left
            fStats2.Top = Me.Top
            fStats2.Owner = Me.Owner
            fStats2.ShowDialog()
            fStats2.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' An exception logs the same failure pair and shows its message, but it leaves the
            ' wizard open so the user can retry.
            App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54021), Me.Text, True)
            App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally

            ' The document and map references are shared with the host and are left for it to manage.

        End Try


    End Sub
    ''' <summary>
    ''' Picking a layer reveals the parameter controls; the result path and its browse button appear
    ''' only in new-dataset mode.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        DistanceLabel.Visible = True
        LinearLabel.Visible = True
        LinearTextBox.Visible = True
        AngleLabel.Visible = True
        AngleTextBox.Visible = True
        ModeLabel.Visible = True
        NoDataTextBox.Visible = True
        ResultLabel.Visible = True
        SameOptionButton.Visible = True
        NewOptionButton.Visible = True
        If (NewOptionButton.Checked = True) Then
            txtResult.Visible = True
            cmdResultShape.Visible = True
        End If
        updateButtons()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'if no layers are listed, prevent saving button from working
        If (LayerComboBox.SelectedIndex < 0) Then
            MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If

        Dim newPath As String = App.ResourceLoader.GetString(203880)
        ' ShowSaveAsDlg fills m_saveAs; cancelling clears txtResult, which keeps Finish disabled
        ' while new-dataset mode is selected.
        If (App.AppContext.ShowSaveAsDlg(newPath, m_saveAs, Me) = True) Then
            txtResult.Text = m_saveAs.fullName

        Else
            txtResult.Text = String.Empty
        End If
        updateButtons()


    End Sub
    ''' <summary>
    ''' Both precision boxes share this filter; setting Handled to True drops the keystroke.
    ''' </summary>
    Private Sub txtLin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AngleTextBox.KeyPress, LinearTextBox.KeyPress
        Dim c As Char = e.KeyChar
        Dim filterObj As TextBox = CType(sender, TextBox)
        e.Handled = App.NativeMethods.FilterOnlyDigitsInput(filterObj, c)
    End Sub
    Private Sub txtLin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AngleTextBox.TextChanged, LinearTextBox.TextChanged, NoDataTextBox.TextChanged
        updateButtons()
    End Sub
    Private Sub txtNodata_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NoDataTextBox.KeyPress
        Dim c As Char = e.KeyChar
        Dim filterObj As TextBox = CType(sender, TextBox)
        ' The no-data box uses a separate floating-point filter from the precision boxes.
        e.Handled = App.NativeMethods.FilterNumericFloatNegativeInput(filterObj, c, False)
    End Sub
    ''' <summary>
    ''' Both option buttons share this handler; switching to the same dataset hides the result path
    ''' but keeps its text and m_saveAs.
    ''' </summary>
    Private Sub opNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewOptionButton.Click, SameOptionButton.Click
        If (NewOptionButton.Checked = True) Then
            txtResult.Visible = True
            cmdResultShape.Visible = True
        Else : txtResult.Visible = False
            cmdResultShape.Visible = False
        End If
        updateButtons()
    End Sub
    ''' <summary>
    ''' The first failing check disables Finish. Linear "0" fails because CInt gives 0. NoData "-5"
    ''' parses, but CInt gives -5, which is below 0, so it also fails. NoData "-0.4" passes, because
    ''' CInt rounds it to 0.
    ''' </summary>
    Private Sub updateButtons()
        Dim dNoData As Double
        If LayerComboBox.SelectedIndex < 0 Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf LinearTextBox.Text = String.Empty Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf CInt(LinearTextBox.Text) = 0 Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf AngleTextBox.Text = String.Empty Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf CInt(AngleTextBox.Text) = 0 Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf NoDataTextBox.Text = String.Empty Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf Not Double.TryParse(NoDataTextBox.Text, dNoData) OrElse CInt(dNoData) < 0 Then
            WizardHost.CurrentPage.FinishEnabled = False
        ElseIf NewOptionButton.Checked = True Then
            ' In new-dataset mode an output path is also required; same-dataset mode needs nothing
            ' further.
            If txtResult.Text = String.Empty Then
                WizardHost.CurrentPage.FinishEnabled = False
            Else
                WizardHost.CurrentPage.FinishEnabled = True
            End If
        Else
            WizardHost.CurrentPage.FinishEnabled = True
        End If
    End Sub

End Class
End Namespace
