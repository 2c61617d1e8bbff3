' Runs a two-page wizard that turns a chosen polyline layer into a new smoothed feature class and
' adds it to the focus map. The constructor fills the layer and parameter combos. On the layer
' page, choosing a layer and an output class gates Next through mButtonManager0. On the parameter
' page, the tolerance check boxes and text boxes gate Finish through mCheckFinishButton.
' FinishClick then reads every control, converts the values, runs two checks on the source class
' and calls App.FeatureClassBuilder.SmoothLines. pVarName is the state shared between the output
' button and FinishClick.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class SmoothPolylinesWizard
    ''' <summary>
    ''' pVarName is filled by App.AppContext.SelectOutputClass when the output button is clicked. FinishClick
    ''' reads its fullName, classReplace and location fields.
    ''' </summary>
    Dim pVarName As App.AppContext.DatasetNameInfo, pBezierVarName As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' A Nothing result and an empty collection get the same message, and the dialog closes before
    ''' any combo is filled, so the wizard never opens without at least one layer to choose.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()  'initialize the dialog
        Dim pLayers As New Collection
        pLayers = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(9338))
        If pLayers Is Nothing Then
            Dim regret As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203921), , App.ResourceLoader.ane(203980))
            Close()
            Exit Sub
        End If
        If pLayers.Count = 0 Then
            Dim goaway As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203921), , App.ResourceLoader.ane(203980))
            Close()
            Exit Sub
        End If
        Parameter1Combo.Items.Clear()
        ' The first parameter offers the whole numbers 2 to 20 and starts at 5. Text = 5 is an
        ' implicit Integer to String conversion that yields "5".
        For i As Integer = 2 To 20
            Dim k As Integer = Parameter1Combo.Items.Add(CStr(i))
        Next
        Parameter1Combo.Text = 5


        ' The second parameter offers 3 to 10 and starts at 3.
        For i As Integer = 3 To 10
            Dim k As Integer = Parameter2Combo.Items.Add(CStr(i))
        Next
        Parameter2Combo.Text = 3
        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To pLayers.Count
            Dim k As Integer = cmbLay.Items.Add(pLayers.Item(i))
        Next

        ' Both pages show the same help text.
        LayerPage.HelpText = App.ResourceLoader.ane(296396)
        ParametersPage.HelpText = LayerPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button. The window handle is narrowed to
    ''' Int32 because ShowHelp takes an Integer.
    ''' </summary>
    Private Sub SmoothPolylinesWizard_KeyDown( _
        ByVal eventSender As System.Object, _
        ByVal eventArgs As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown

        Dim KeyCode As Integer = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                Dim lhWnd As System.IntPtr = Me.Handle

                App.HelpNative.ShowHelp(lhWnd.ToInt32, App.ResourceLoader.ane(296375))
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick

        Dim lhWnd As Integer = Me.Handle.ToInt32

        App.HelpNative.ShowHelp(lhWnd, App.ResourceLoader.ane(296375))

    End Sub

    ''' <summary>
    ''' The wizard closes only when the user answers Yes. A No leaves every choice as it was.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim ButtPressed As MsgBoxResult
        ButtPressed = MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, App.ResourceLoader.ane(203440))

        'if user clicks NO then return
        If ButtPressed = MsgBoxResult.No Then
            Exit Sub
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Entering the parameter page re-runs the Finish check, so Finish matches the current check
    ''' boxes even when no change event has fired on that page yet.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If NextPage Is ParametersPage Then
            mCheckFinishButton()
        End If
    End Sub

    ''' <summary>
    ''' Reads the layer, output name, method, parameters and tolerances, and runs the class checks.
    ''' Only when both checks pass does it build and add the smoothed class. Each normal exit shows
    ''' the result dialog or messages and then closes the wizard.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApplication As IApplication = App.AppContext.MxApplication
        Dim pDoc As IMxDocument = pApplication.Document
        Dim pMap As IMap = pDoc.FocusMap

        Try
            Dim sT As String = Me.Text
            Dim layName As String
            layName = cmbLay.Text
            Dim outputName As String = pVarName.fullName

            ' When the chosen output replaces an existing class, a false result from DeleteExistingClass keeps the
            ' wizard open with a red message. It also clears the output name, so it has to be
            ' chosen again.
            If pVarName.classReplace Then
                If Not App.AppContext.DeleteExistingClass(pVarName.locationPath, pVarName.baseName, pVarName.locationCategory) Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.ane(203465) + pVarName.fullName + App.ResourceLoader.ane(203500)
                    Me.MainWizard.labDescription.ForeColor = Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim chkNetwork As Boolean = NetworkCheck.Checked

            Dim type As String
            ' These are radio options. When none of the three named ones is checked, the fourth
            ' string is passed as the method.
            If OptionBezier.Checked Then
                type = App.ResourceLoader.ane(60282)
            ElseIf OptionBottom.Checked Then
                type = App.ResourceLoader.ane(59409)
            ElseIf OptionTop.Checked Then
                type = App.ResourceLoader.ane(60267)
            Else
                type = App.ResourceLoader.ane(117545)
            End If


            Dim iterations As Boolean = False

            ' Convert.ToInt16 throws on text that is not a whole number in Int16 range. That
            ' exception lands in the Catch below, which shows its message and leaves the wizard
            ' open.
            Dim nSmoothness As Short = Convert.ToInt16(Parameter1Combo.Text)
            Dim nFreedom As Short = Convert.ToInt16(Parameter2Combo.Text)

            Dim nDensify As Double
            ' A tolerance counts only when its box is checked. For example, a checked box with
            ' "2.5" gives 2.5, while an unchecked box with "2.5" gives 0. The empty-text branch
            ' cannot be reached through Finish, because mCheckFinishButton disables it in that
            ' case.
            If DensifyCheck.Checked Then
                If DensifyTextBox.Text = String.Empty Then
                    nDensify = 0
                Else
                    nDensify = System.Convert.ToDouble(DensifyTextBox.Text)
                End If
            Else
                nDensify = 0
            End If

            Dim nGeneralize As Double
            If GeneralizeCheck.Checked Then
                If GeneralizeTextBox.Text = String.Empty Then
                    nGeneralize = 0
                Else
                    nGeneralize = System.Convert.ToDouble(GeneralizeTextBox.Text)
                End If
            Else
                nGeneralize = 0
            End If
            Dim warnings As String = String.Empty

            ' The result dialog is created before the checks because the early-exit branch below
            ' also shows it.
            Dim dlg1 As New App.ResultLogoForm

            dlg1.Text = sT

            Dim pFCSmoothed As IFeatureClass = Nothing

            Dim pLay As IFeatureLayer
            pLay = App.LayerLookup.GrabLayer(layName)
            Dim pFC As IFeatureClass = pLay.FeatureClass

            ' When this check returns False, whatever it wrote into warnings is shown in the
            ' result dialog. The dialog sits 20 pixels up and left of the wizard, and the wizard
            ' then closes without building anything.
            If Not App.KeyTable.ew(pFC, warnings, Nothing) Then
                dlg1.ResultLabel.Text = warnings

                dlg1.StartPosition = FormStartPosition.Manual
                dlg1.Left = Me.Left - 20
                dlg1.Top = Me.Top - 20
                dlg1.Owner = Me.Owner
                Dim res As DialogResult = dlg1.ShowDialog()
                dlg1.Dispose()

                Me.Close()
                MyBase.Finalize()
                Exit Sub
            End If

            Dim k As Boolean

            Dim stc As String = App.ResourceLoader.ane(155480)
            k = App.DialogHelper.ShowMessage(stc, sT, True)


            ' The feature count is taken over the whole class, since a Nothing filter is passed.
            ' When this check returns False, the closing messages are shown and the wizard closes
            ' without smoothing.
            If Not App.KeyTable.gc(App.KeyTable.fc(100, pFC.FeatureCount(Nothing))) Then
                Dim succ As Boolean = App.NativeMethods.ht(sT)
                stc = App.ResourceLoader.ane(54127)
                App.DialogHelper.ShowMessage(stc, sT, True)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
                dlg1.Dispose()
                Me.Close()
                MyBase.Finalize()
                Exit Sub

            End If

            ' A Nothing result is treated as failure. Only a returned class is added to the focus
            ' map.
            pFCSmoothed = App.FeatureClassBuilder.SmoothLines(pFC, outputName, type, nSmoothness, nFreedom, chkNetwork, nDensify, nGeneralize)

            If Not pFCSmoothed Is Nothing Then
                App.LayerLookup.AddFeatureClassToMap(pFCSmoothed, pMap)

                dlg1.ResultLabel.Text = App.ResourceLoader.ane(137087)
                stc = App.ResourceLoader.ane(54127)
                App.DialogHelper.ShowMessage(stc, sT, True)

                stc = App.ResourceLoader.ane(54036)
                k = App.DialogHelper.ShowMessage(stc, "", False)

            Else
                ' warnings holds whatever the first check left in it. When that is empty, a
                ' generic failure text is shown instead.
                If warnings = String.Empty Then
                    dlg1.ResultLabel.Text = App.ResourceLoader.ane(203690)
                Else
                    dlg1.ResultLabel.Text = warnings
                End If

                stc = App.ResourceLoader.ane(54021)
                k = App.DialogHelper.ShowMessage(stc, sT, True)

                stc = App.ResourceLoader.ane(54036)
                k = App.DialogHelper.ShowMessage(stc, "", False)
            End If

            ' Both the success and failure paths end here. The result dialog is modal, placed at
            ' the wizard's top-left corner and owned by the wizard's owner, and the wizard closes
            ' once it is dismissed.
            dlg1.StartPosition = FormStartPosition.Manual
            dlg1.Left = Me.Left
            dlg1.Top = Me.Top
            dlg1.Owner = Me.Owner
            Dim res1 As DialogResult = dlg1.ShowDialog()
            dlg1.Dispose()
            Me.Close()
            MyBase.Finalize()
        Catch ex As Exception
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Reads the chosen layer's spatial reference to fill the units label used by both tolerance
    ''' boxes. It then reveals the output controls and re-evaluates Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatureClassLay As IFeatureLayer
        pFeatureClassLay = App.LayerLookup.GrabLayer(cmbLay.Text)
        Dim pFeatureClass As IFeatureClass
        pFeatureClass = pFeatureClassLay.FeatureClass
        Dim pGeoDataset As IGeoDataset
        pGeoDataset = pFeatureClass
        Dim pSpatialRef As ISpatialReference2
        pSpatialRef = pGeoDataset.SpatialReference
        Dim pFeatureSelection As IFeatureSelection = pFeatureClassLay
        Dim pSelectionSet As ISelectionSet = pFeatureSelection.SelectionSet
        UnitsLabel.Text = App.NativeMethods.GetUnits(pSpatialRef)
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        NetworkCheck.Visible = True
        mButtonManager0()

    End Sub

    ''' <summary>
    ''' The output name cannot be chosen before a layer is selected. If SelectOutputClass returns False the name
    ''' is cleared, which disables Next.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            Dim regret As MsgBoxResult = MsgBox(App.ResourceLoader.ane(205145), , App.ResourceLoader.ane(148))
            Exit Sub
        End If
        Dim sT As String
        sT = App.ResourceLoader.ane(203880)
        ' On True, the chosen full name is shown and also serves as the non-empty text that
        ' mButtonManager0 requires.
        If App.AppContext.SelectOutputClass(sT, pVarName, Me) Then
            txtResult.Text = pVarName.fullName
        Else
            txtResult.Text = String.Empty
        End If
        mButtonManager0()
    End Sub
    ''' <summary>
    ''' Enables Next only when a layer is selected and txtResult holds an output name. For example,
    ''' selecting a layer before choosing an output still leaves Next disabled.
    ''' </summary>
    Private Sub mButtonManager0()
        Dim sT As String = String.Empty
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
    ''' <summary>
    ''' Applies the same numeric key filter as ToleranceTextBox_KeyPress.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        e.Handled = App.NativeMethods.FilterNumericKey(tb, e.KeyChar, False)
    End Sub


    ''' <summary>
    ''' The Bezier option hides the second parameter. FinishClick still reads Parameter2Combo and
    ''' passes its value on.
    ''' </summary>
    Private Sub OptionBezier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionBezier.Click
        Parameter2Combo.Visible = False
        Parameter2Label.Visible = False
    End Sub

    ''' <summary>
    ''' The Bottom and Top options show the second parameter again, each with its own label text.
    ''' </summary>
    Private Sub OptionBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionBottom.Click
        Parameter2Label.Text = App.ResourceLoader.ane(287771)
        Parameter2Combo.Visible = True
        Parameter2Label.Visible = True
    End Sub

    Private Sub OptionTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionTop.Click
        Parameter2Label.Text = App.ResourceLoader.ane(288066)
        Parameter2Combo.Visible = True
        Parameter2Label.Visible = True
    End Sub

    ''' <summary>
    ''' Keystrokes are filtered through FilterNumericKey, and Handled=True drops the key.
    ''' </summary>
    Private Sub ToleranceTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DensifyTextBox.KeyPress, GeneralizeTextBox.KeyPress
        Dim tb As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        e.Handled = App.NativeMethods.FilterNumericKey(tb, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' One handler serves both tolerance boxes, so every edit in either box re-evaluates Finish.
    ''' </summary>
    Private Sub DensifyTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DensifyTextBox.TextChanged, GeneralizeTextBox.TextChanged
        mCheckFinishButton()
    End Sub

    ''' <summary>
    ''' UnitsLabel stays visible while either tolerance box is checked. Unchecking Densify hides it
    ''' only when Generalize is also unchecked.
    ''' </summary>
    Private Sub DensifyCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DensifyCheck.CheckedChanged
        If DensifyCheck.Checked Then
            DensifyLabel.Visible = True
            DensifyTextBox.Visible = True

            UnitsLabel.Visible = True

        Else
            DensifyLabel.Visible = False
            DensifyTextBox.Visible = False
            If Not GeneralizeCheck.Checked Then
                UnitsLabel.Visible = False
            End If
        End If
        mCheckFinishButton()
    End Sub

    ''' <summary>
    ''' This handler mirrors the Densify handler, with the two check boxes swapped.
    ''' </summary>
    Private Sub GeneralizeCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneralizeCheck.CheckedChanged
        If GeneralizeCheck.Checked Then
            GeneralizeLabel.Visible = True
            GeneralizeTextBox.Visible = True

            UnitsLabel.Visible = True

        Else
            GeneralizeLabel.Visible = False
            GeneralizeTextBox.Visible = False
            If Not DensifyCheck.Checked Then
                UnitsLabel.Visible = False
            End If
        End If
        mCheckFinishButton()
    End Sub

    ''' <summary>
    ''' Enables Finish only when a layer is selected and each checked tolerance parses as a non-zero
    ''' Double. For example, "0" or an empty box disables Finish, and "1.5" enables it. A negative
    ''' value is not rejected here. The output name is not checked here, because Next on the layer
    ''' page already required it.
    ''' </summary>
    Private Sub mCheckFinishButton()
        Dim dTol As Double
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If DensifyCheck.Checked Then
            If DensifyTextBox.Text = String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                If Not Double.TryParse(DensifyTextBox.Text, dTol) OrElse dTol = 0 Then
                    Me.MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        End If

        If GeneralizeCheck.Checked Then
            If GeneralizeTextBox.Text = String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                If Not Double.TryParse(GeneralizeTextBox.Text, dTol) OrElse dTol = 0 Then
                    Me.MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If

        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
