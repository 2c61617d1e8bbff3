' Runs a wizard that cleans dangles in a chosen feature layer and writes the result to a new
' feature class. The constructor fills the layer list. Choosing a layer and an output name enables
' Next and pre-fills the tolerance page. Edits on the tolerance page rerun FinishEnableCheck,
' which gates Finish. The Finish handler then checks the output name, the tolerances, the class
' lock and the feature count, in that order. It calls CleanDangles, adds any result to the focus
' map and reports the outcome in a result dialog. The save-name form fills selectedFeatureClass
' and dFuzzyTol is refreshed, and both carry state between these steps.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto

Namespace JalneVik
Public Class CleanDangleWizard

#Region "Global variables"
    Dim asFullPathNewFC As String
    ''' <summary>
    ''' Set from the class's own tolerance by NextEnableCheck, then overwritten at Finish from the
    ''' text box, or from the layer-name fallback when the box is not numeric.
    ''' </summary>
    Dim dFuzzyTol As Double
    Dim IsCompleted As Boolean
    ''' <summary>
    ''' Filled by MakeSaveNameForm in cmdResultShape_Click; Finish reads its fullName, classReplace,
    ''' locationPath, baseName and locationCategory.
    ''' </summary>
    Dim selectedFeatureClass As App.AppContext.DatasetNameInfo

#End Region

    Public Sub New()

        ' Lets pending window messages be processed before the form's controls are created.
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim c As New Collection
        c = App.LayerLookup.GetInputLayers(App.ResourceLoader.GetString(9338))
        ' A Nothing collection and an empty one get the same message, and Return skips filling the
        ' list and setting the help texts.
        If c Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Return
        Else
            If c.Count = 0 Then
                MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
                Me.Close()
                Return
            End If
        End If

        ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To c.Count
            Me.cmbLay.Items.Add(c.Item(i))
        Next

        LayerPage.HelpText = App.ResourceLoader.GetString(291017)
        ' Both pages show the same help text, which FinishEnableCheck restores into labDescription
        ' when the name check passes with no message.
        TolerancePage.HelpText = LayerPage.HelpText
    End Sub

    Private Sub CleanDangleWizard_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                App.HelpNative.ApplicationHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(290972))
        End Select
    End Sub

    Private Sub ShowHelp() Handles MainWizard.HelpClick
        App.HelpNative.ApplicationHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(290972))
    End Sub

    'Button ABORT
    Private Sub CloseForm() Handles MainWizard.CancelClick
        Dim answer As MsgBoxResult
        ' Only a Yes answer closes the form; No leaves the wizard on its current page with all
        ' entries intact.
        answer = MsgBox(App.ResourceLoader.GetString(203355), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), App.ResourceLoader.GetString(203440))
        If answer = MsgBoxResult.Yes Then
            Me.Close()
            Return
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Leaving the tolerance page revalidates Finish; moving on from other pages needs no check
        ' here.
        If CurrentPage Is TolerancePage Then
            FinishEnableCheck()
            Return
        End If

    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        ' This routine is called when the user presses the 
        ' Finish button.

        Dim pApp As IApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pMxDocument As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDocument.FocusMap

        Try
            ' Check if new feature class name is already present on disk
            ' ******************************************************

            ' name of the wizard
            Dim sWizardName As String = Me.Text
            ' name of the layer that we want to clean
            Dim sLayerName As String = cmbLay.Text
            ' Nome della nuova feature class
            Dim fullNewFCName As String = Me.selectedFeatureClass.fullName

            ' Playing with new feature class name

            If Me.selectedFeatureClass.classReplace = True Then
                ' Checked only when an existing class is to be replaced; on failure the reason is
                ' shown in red, the output name box is cleared and Finish stops before any work.
                If App.AppContext.BasicCheckResultName(Me.selectedFeatureClass.locationPath, Me.selectedFeatureClass.baseName, Me.selectedFeatureClass.locationCategory) = False Then
                    MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & Me.selectedFeatureClass.fullName & App.ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Return
                End If
            End If

            ' Get the tolerances
            If IsNumeric(Me.FuzzyTextBox.Text) Then
                dFuzzyTol = CDbl(FuzzyTextBox.Text)
            Else
                dFuzzyTol = App.NativeMethods.ReturnFuzzyTolerance(Me.cmbLay.Text)
            End If
            ' A non-numeric dangle tolerance makes CDbl throw here. The Catch below then shows
            ' the error message.
            Dim dDanglingTol As Double = CDbl(DanglingToleranceBox.Text)

            ' FEATURE CLASS VETTING
            ' **********************************
            ' Must be sure that the FC is not locked
            Dim asMsg As String = String.Empty
            ' One result form serves the lock message, the feature-limit path and the final
            ' report, and it is disposed on each of those paths.
            Dim f As New App.ResultLogoForm
            f.Text = sWizardName

            ' Controllo se la FC e' lockata
            Dim pResultFC As IFeatureClass = Nothing
            Dim pLayer As IFeatureLayer = App.LayerLookup.GetFeatureLayer(sLayerName)
            Dim pFC As IFeatureClass = pLayer.FeatureClass
            ' asMsg receives the lock message here and is reused below as the failure text if
            ' CleanDangles returns Nothing.
            If App.KeyTable.CheckFeatureClassLock(pFC, asMsg, Nothing) = False Then
                f.ResultLabel.Text = asMsg
                ' Center the result form in the center of the dialog box
                f.StartPosition = FormStartPosition.Manual
                ' The lock message is placed 20 pixels up and left of the wizard; the final report
                ' further down aligns with it exactly.
                f.Left = Me.Left - 20
                f.Top = Me.Top - 20
                f.Owner = Me.Owner
                Dim res As DialogResult = f.ShowDialog()
                f.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If
            App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(155480), sWizardName, True)

            ' Check number of features
            If App.KeyTable.IsWithinLimit(App.KeyTable.CompareFeatureLimit(100, pFC.FeatureCount(Nothing))) = False Then
                Dim bShown As Boolean = App.NativeMethods.ShowFeatureLimitMessage(sWizardName)
                App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(54127), sWizardName, True)
                App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(54036), "", False)
                f.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If

            ' The two check boxes are passed as flags; their handlers ensure the second is only
            ' true when the first is.
            pResultFC = App.FeatureClassBuilder.CleanDangles(pFC, fullNewFCName, dDanglingTol, NodeCheckBox.Checked, NearestCheckBox.Checked, dFuzzyTol)
            ' Ora devo controllare come e' finita la creazione della classe  
            ' Se e' andata tutto bene devo visualizzare a video la nuova feature class
            If IsNothing(pResultFC) = False Then
                ' Only a created class is added to the focus map; on Nothing the map is left
                ' unchanged.
                App.LayerLookup.AddResultToMap(pResultFC, pMap)

                ' La feature class e' stata creata con successo.
                f.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(54127), sWizardName, True)
                App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(54036), "", False)
            Else
                ' With no lock message a generic failure text is shown; otherwise the text stored
                ' by the lock check is repeated.
                If asMsg = String.Empty Then
                    f.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    f.ResultLabel.Text = asMsg
                End If
                App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(54021), sWizardName, True)
                App.DialogHelper.WriteLogEntry(App.ResourceLoader.GetString(54036), "", False)
            End If

            ' Center the result form in the center of the dialog box
            f.StartPosition = FormStartPosition.Manual
            f.Left = Me.Left
            f.Top = Me.Top
            f.Owner = Me.Owner
            Dim ress As DialogResult = f.ShowDialog()
            f.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception, including CDbl on a non-numeric dangle tolerance, is reported with
            ' the wizard caption as title and leaves the form open.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Selecting a layer reveals the output-name controls and reruns the Next check, which also
    ''' reloads the tolerance defaults for that layer.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        IsCompleted = True
        NextEnableCheck()
    End Sub

    Private Sub cmdResultShape_Click(sender As Object, e As System.EventArgs) Handles cmdResultShape.Click
        ' An output name cannot be chosen before a layer, because the save-name form works from
        ' the selection.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Return
        End If

        Dim s As String = App.ResourceLoader.GetString(203880)
        If App.AppContext.MakeSaveNameForm(s, Me.selectedFeatureClass, Me) = True Then
            txtResult.Text = Me.selectedFeatureClass.fullName
        Else
            ' A cancelled save-name dialog clears the name, so NextEnableCheck below disables
            ' Next.
            txtResult.Text = String.Empty
        End If
        NextEnableCheck()
    End Sub

    ''' <summary>
    ''' Enables Next only when a layer and an output name are both set. Each successful pass
    ''' replaces FuzzyTextBox with the class tolerance, so earlier edits are lost when the layer
    ''' changes. Both units labels are set from the layer's spatial reference.
    ''' </summary>
    Private Sub NextEnableCheck()
        Dim sUnits As String

        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Return
        End If

        Dim pLayer As IFeatureLayer = App.LayerLookup.GetFeatureLayer(cmbLay.Text)
        Dim pFC As IFeatureClass = pLayer.FeatureClass
        dFuzzyTol = App.NativeMethods.ReturnClassFuzzyTolerance(pFC)
        ' The number format string comes from resources, and FuzzyResetButton uses the same one,
        ' so reset and initial values look alike.
        FuzzyTextBox.Text = dFuzzyTol.ToString(App.ResourceLoader.GetString(227366))
        Dim pGeoDataset As IGeoDataset = CType(pFC, IGeoDataset)
        Dim pSpatialReference As ISpatialReference2 = CType(pGeoDataset.SpatialReference, ISpatialReference2)
        sUnits = App.NativeMethods.GetUnitsName(pSpatialReference)
        FuzzyUnitsLabel.Text = sUnits
        DanglingUnitsLabel.Text = sUnits
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub FuzzyTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles FuzzyTextBox.KeyPress
        Dim cEdit As TextBox = CType(sender, TextBox)
        ' Setting Handled to True drops the typed character, so OnKeyPressEdit decides which keys
        ' reach the box.
        e.Handled = App.NativeMethods.OnKeyPressEdit(cEdit, e.KeyChar, False)
    End Sub

    Private Sub FuzzyTextBox_TextChanged(sender As Object, e As System.EventArgs) Handles FuzzyTextBox.TextChanged
        FinishEnableCheck()
    End Sub

    Private Sub FuzzyResetButton_Click(sender As Object, e As System.EventArgs) Handles FuzzyResetButton.Click
        ' Without a selected layer there is no class to read, so only the Finish check runs.
        If cmbLay.SelectedIndex <> -1 Then
            Dim pLayer As IFeatureLayer = App.LayerLookup.GetFeatureLayer(cmbLay.Text)
            Dim f As IFeatureClass = pLayer.FeatureClass
            Dim df As Double = App.NativeMethods.ReturnClassFuzzyTolerance(f)
            FuzzyTextBox.Text = df.ToString(App.ResourceLoader.GetString(227366))
        End If
        FinishEnableCheck()
    End Sub

    Private Sub DanglingToleranceBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DanglingToleranceBox.KeyPress
        Dim cEdit As TextBox = CType(sender, TextBox)
        e.Handled = App.NativeMethods.OnKeyPressEdit(cEdit, e.KeyChar, False)
    End Sub

    Private Sub DanglingToleranceBox_TextChanged(sender As Object, e As System.EventArgs) Handles DanglingToleranceBox.TextChanged
        FinishEnableCheck()
    End Sub

    Private Sub NodeCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles NodeCheckBox.CheckedChanged
        ' Unchecking the first box clears the second; the second's handler then sees False and
        ' does nothing, so the two handlers do not loop.
        If Me.NodeCheckBox.Checked = False Then
            Me.NearestCheckBox.Checked = False
        End If
    End Sub

    Private Sub NearestCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles NearestCheckBox.CheckedChanged
        ' Checking the second box forces the first on, so the second is never checked while the
        ' first is clear.
        If Me.NearestCheckBox.Checked = True Then
            Me.NodeCheckBox.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Gates Finish in two stages. First, SetFeatureClassNameEdit validates the name with the fuzzy
    ''' tolerance text and returns any message in sName. A False result, or True with a non-empty
    ''' message, shows sName in red; only False disables Finish and stops. Second, the dangle
    ''' tolerance must be non-empty, numeric and above zero. For example "0.5" enables Finish, while
    ''' "0", "abc" or an empty box disables it.
    ''' </summary>
    Private Sub FinishEnableCheck()
        Dim sName As String = ""
        Dim bOutput As Boolean

        If cmbLay.SelectedIndex <> -1 Then
            bOutput = App.AppContext.SetFeatureClassNameEdit(cmbLay.Text, FuzzyTextBox.Text, sName)
            If bOutput = True Then
                If sName.Length > 0 Then
                    MainWizard.labDescription.Text = sName
                    MainWizard.labDescription.ForeColor = Color.Red
                Else
                    MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                    MainWizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                MainWizard.labDescription.Text = sName
                MainWizard.labDescription.ForeColor = Color.Red
                MainWizard.CurrentPage.FinishEnabled = False
                Return
            End If
        End If

        If Len(Me.DanglingToleranceBox.Text) > 0 Then
            If IsNumeric(Me.DanglingToleranceBox.Text) Then
                If CDbl(Me.DanglingToleranceBox.Text) > 0 Then
                    MainWizard.CurrentPage.FinishEnabled = True
                Else
                    MainWizard.CurrentPage.FinishEnabled = False
                    Return
                End If
            Else
                MainWizard.CurrentPage.FinishEnabled = False
                Return
            End If
        Else
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
