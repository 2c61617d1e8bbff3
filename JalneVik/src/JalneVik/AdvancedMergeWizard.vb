' A two-page wizard merges one feature layer with another into a result feature class and adds the
' result to the focus map. The constructor fills the target combo from the "LayerList" table.
' Picking a target refills the overlay combo, resets the tolerance and its units, and re-checks
' page 1. Next on page 1 needs a target and a result name, which is stored in m_Layer. Finish on
' page 2 needs an accepted tolerance and an overlay layer, re-checked by finalChangeTextBoxPage2
' on every relevant edit. FinishClick validates again, checks synchronization and feature-count
' limits, calls Advanced_Merge, reports through a ResultLogoForm and closes.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class AdvancedMergeWizard
    Private m_value As String
    ''' <summary>
    ''' Holds the target's XY tolerance from the last target selection; it is written only in
    ''' cmbLay_SelectedIndexChanged.
    ''' </summary>
    Private dbFuzzySetting As Double
    ''' <summary>
    ''' Filled by setResultLayer in cmdResultShape_Click and read by FinishClick for the output
    ''' name, the replace flag and the location checks. txtResult gets a name here only when
    ''' setResultLayer succeeds.
    ''' </summary>
    Private m_Layer As App.AppContext.DatasetNameInfo
    Private m_LayerOverlay As App.AppContext.DatasetNameInfo


#Region "Form event procedures"
    Public Sub New()

        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Dim i As Integer
        Dim sMerge As New Collection

        Dim sLayName As String = "LayerList"
        sMerge = App.LayerLookup.ReadFromTable(sLayName)

        ' A missing list and an empty list show the same message and close the wizard. The rest of
        ' setup, including the page help texts, is skipped.
        If sMerge Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If (sMerge.Count = 0) Then
            Dim iresp As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To sMerge.Count
            Dim itm As Object = Me.cmbLay.Items.Add(sMerge.Item(i))
        Next i
        ' end fill Layers
        Me.WizardPage1.HelpText = App.ResourceLoader.GetString(274969)
        Me.WizardPage2.HelpText = App.ResourceLoader.GetString(228782)
    End Sub

    ''' <summary>
    ''' F1 and the wizard's Help button open the same help topic.
    ''' </summary>
    Private Sub AdvancedMergeWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Call App.HelpNative.ShowETHelp(Me.Handle.ToInt32, "RegionByEscalar")
        End If
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call App.HelpNative.ShowETHelp(Me.Handle.ToInt32, "RegionByEscalar")
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim resp As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, App.ResourceLoader.GetString(203440))
        ' Any answer other than Yes keeps the wizard open with its inputs unchanged.
        If resp <> MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page 2 re-runs its validation, so Finish reflects the current tolerance and
        ' overlay choice.
        If NewPage Is Me.WizardPage2 Then finalChangeTextBoxPage2()
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As IApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap
        Dim fuzzyTolerance As Double
        Dim f As App.ResultLogoForm = Nothing
        Try
            Dim sMsgs As String = Me.Text
            Dim targetLayerName As String = Me.cmbLay.Text '"Source_Layer"
            Dim mergeLayerName As String = Me._cmbLay2.Text
            Dim outputName As String = Me.m_Layer.fullName
            ' validate if the result layer is file based
            If (Me.m_Layer.classReplace = True) Then
                ' When replace is requested, the result location must pass IsFileBased. Otherwise
                ' the message is shown in red, the result name is cleared and the wizard stays
                ' open without merging.
                If (Not App.AppContext.IsFileBased(Me.m_Layer.locationPath, m_Layer.baseName, _
                    m_Layer.locationCategory)) Then
                    Me.Wizard1.labDescription.Text = "The layer " & Me.m_Layer.fullName & _
                        " is not in a GDB file or SDE database. Set this option to FALSE"
                    Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Return
                End If
            End If
            '--------------------
            fuzzyTolerance = CType(Me._txtFuzzy.Text, Double)
            ' The options map None to -1, Low to 0, Same to 1 and High to 2. If none is checked,
            ' priority keeps its default of 0.
            Dim priority As Short
            If (Me._opErase.Checked) Then
                priority = -1
            ElseIf (Me._opLow.Checked) Then
                priority = 0
            ElseIf (Me._opSame.Checked) Then
                priority = 1
            Else
                If (Me._opHigh.Checked) Then priority = 2
            End If
            Dim sErrorMsg As String
            sErrorMsg = String.Empty
            f = New App.ResultLogoForm
            f.Text = sMsgs
            Dim pFeatureClass As IFeatureClass = Nothing
            Dim pLayerTarget As IFeatureLayer = App.LayerLookup.gFLayer(targetLayerName)
            Dim pFeatCls1 As IFeatureClass = pLayerTarget.FeatureClass
            Dim pLayerJoin As IFeatureLayer = App.LayerLookup.gFLayer(mergeLayerName)
            Dim pFeatCls2 As IFeatureClass = pLayerJoin.FeatureClass
            ' ValidaSincronizada may write its reason into sErrorMsg. On failure that text is
            ' shown in a result form offset 20 pixels up and left of the wizard, and the wizard
            ' closes without merging.
            If (Not App.KeyTable.ValidaSincronizada(pFeatCls1, sErrorMsg, pFeatCls2)) Then
                f.ResultLabel.Text = sErrorMsg
                f.StartPosition = FormStartPosition.Manual
                f.Left = Me.Left - 20
                f.Top = Me.Top - 20
                f.Owner = Owner
                Dim res As DialogResult = f.ShowDialog()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            Call App.DialogHelper.AddMessageEn("Processing layers", sMsgs, True)
            ' Each layer's feature count is passed through CheckCount with 100 and then IsAllowed.
            ' If either layer fails, the limit message is shown and the wizard closes without
            ' merging.
            If Not App.KeyTable.IsAllowed(App.KeyTable.CheckCount(100, pFeatCls1.FeatureCount(Nothing))) Or Not App.KeyTable.IsAllowed(App.KeyTable.CheckCount(100, pFeatCls2.FeatureCount(Nothing))) Then
                Call App.NativeMethods.ShowLimitMessage(sMsgs)
                Call App.DialogHelper.AddMessageEn(App.ResourceLoader.GetString(54127), sMsgs, True)
                Call App.DialogHelper.AddMessageEn(App.ResourceLoader.GetString(54036), "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            ' outputName carries the result layer's full name from m_Layer, and mergeLayerName is
            ' the name of the join layer.
            pFeatureClass = App.FeatureMerger.Advanced_Merge(pFeatCls1, pFeatCls2, outputName, fuzzyTolerance, priority)
            ' sErrorMsg is never passed to Advanced_Merge, so the failure branch can show only
            ' text left by ValidaSincronizada or the generic message.
            If Not (pFeatureClass Is Nothing) Then
                App.LayerLookup.AddToMap(pFeatureClass, pMap)
                f.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.AddMessageEn(App.ResourceLoader.GetString(54127), sMsgs, True)
                App.DialogHelper.AddMessageEn(App.ResourceLoader.GetString(54036), "", False)
            Else
                If (sErrorMsg = String.Empty) Then
                    f.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    f.ResultLabel.Text = sErrorMsg
                End If
                App.DialogHelper.AddMessageEn(App.ResourceLoader.GetString(54021), sMsgs, True)
                App.DialogHelper.AddMessageEn(App.ResourceLoader.GetString(54036), "", False)
            End If
            ' The result form opens at the wizard's top-left corner. ShowDialog blocks until it is
            ' dismissed, and only then does the wizard close.
            f.StartPosition = FormStartPosition.Manual
            f.Left = Me.Left
            f.Top = Me.Top
            f.Owner = Owner
            f.ShowDialog()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
        Finally
            ' Runs on every exit, including the early Exit Sub paths and caught exceptions, so
            ' each result form created here is disposed.
            If f IsNot Nothing Then f.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
#End Region

#Region "Obtaining target data from user"
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        '-------------------------- fill cmbLay2 used to define the layer to overlay
        Dim i As Integer
        Dim sMerge As New Collection

        ' The overlay list is rebuilt on each target change, so any earlier overlay selection is
        ' lost and has to be picked again.
        Me._cmbLay2.Items.Clear()
        Me._cmbLay2.Text = String.Empty

        Dim pFeatCls2 As IFeatureClass = Nothing
        Dim pLayerOverlay As IFeatureLayer = Nothing
        Dim sLayName As String = "LayerList"
        ' The table is read again here rather than reusing the constructor's list, and this result
        ' is not checked for Nothing.
        sMerge = App.LayerLookup.ReadFromTable(sLayName)

        For i = 1 To sMerge.Count
            ' Entries are compared to the target by text, so every entry with the target's name is
            ' left out of the overlay list.
            If (Me.cmbLay.Text <> CStr(sMerge.Item(i))) Then
                Dim itm As Object = Me._cmbLay2.Items.Add(sMerge.Item(i))
            End If
        Next i
        pLayerOverlay = App.LayerLookup.gFLayer(Me.cmbLay.Text)
        pFeatCls2 = pLayerOverlay.FeatureClass

        dbFuzzySetting = App.NativeMethods.XY_Tolerance(pFeatCls2)
        ' The tolerance is reset to the target's XY tolerance with at least two decimals. For
        ' example, 1.5 shows as "1.50" and 0.001 as "0.001".
        Me._txtFuzzy.Text = dbFuzzySetting.ToString("#######0.00##########")
        Dim iGeoDset2 As IGeoDataset
        iGeoDset2 = CType(pFeatCls2, ESRI.ArcGIS.Geodatabase.IGeoDataset)
        ' find Units
        Dim ispatialRef As ISpatialReference2 = CType(iGeoDset2.SpatialReference, ISpatialReference2)
        ' The units label follows the target's spatial reference, so the tolerance is read in the
        ' target's units.
        Me._lblFuzzyUnits.Text = App.NativeMethods.GetUnits(ispatialRef)

        '---- final change Text Box 01
        finalChangeTextBoxPAge1()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' A result layer can be chosen only after a target is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim iresp As MsgBoxResult = MsgBox("Please select an event first...", MsgBoxStyle.OkOnly, "Error...")
            Exit Sub
        End If

        Dim sLayerName As String = "CoverageType"
        ' On failure the result name is cleared, so the check below disables Next.
        If (App.AppContext.setResultLayer(sLayerName, Me.m_Layer, Me)) Then
            Me.txtResult.Text = Me.m_Layer.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        '---- final change Text Box 01
        finalChangeTextBoxPAge1()
    End Sub
    ''' <summary>
    ''' Next on page 1 is enabled only when a target is selected and txtResult holds text.
    ''' </summary>
    Private Sub finalChangeTextBoxPAge1()
        If (Me.cmbLay.SelectedIndex < 0) Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Return
        End If
        If (Me.txtResult.Text = String.Empty) Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If

    End Sub
    Private Sub txtFuzzy_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtFuzzy.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim keyChar As Char = eventArgs.KeyChar
        ' KeyAscii_Change decides whether the keystroke is rejected. Setting Handled to True keeps
        ' the character out of the box.
        eventArgs.Handled = App.NativeMethods.KeyAscii_Change(txtBox, keyChar, False)
    End Sub
    Private Sub txtFuzzy_TextChangedLayerName(sender As Object, e As System.EventArgs) Handles _txtFuzzy.TextChanged
        ' set the new value
        finalChangeTextBoxPage2()
    End Sub


    Private Sub btnFuzzyReset_Click(sender As System.Object, e As System.EventArgs) Handles _btnFuzzyReset.Click
        Dim iFeatCls2 As IFeatureClass
        Dim iFeatLay2 As IFeatureLayer
        Dim xyTolerance As Double

        ' Without a target nothing is reset, but page 2 is still re-validated.
        If (Me.cmbLay.SelectedIndex <> -1) Then
            iFeatLay2 = App.LayerLookup.gFLayer(Me.cmbLay.Text)
            iFeatCls2 = iFeatLay2.FeatureClass
            xyTolerance = App.NativeMethods.XY_Tolerance(iFeatCls2)
            Me._txtFuzzy.Text = xyTolerance.ToString("#######0.00##########")
        End If
        '---- final change Text Box in Page 02
        finalChangeTextBoxPage2()
    End Sub
    ''' <summary>
    ''' The tolerance is validated against the target layer. A failure disables Next and Finish
    ''' and returns before the layer check below.
    ''' </summary>
    Private Sub finalChangeTextBoxPage2()
        Dim sError As String = String.Empty
        Dim bRest As Boolean
        ' With no target selected, the tolerance check is skipped and Finish depends only on the
        ' overlay combo.
        If (Me.cmbLay.SelectedIndex <> -1) Then
            bRest = App.AppContext.validaNumericoPositivo(Me.cmbLay.Text, Me._txtFuzzy.Text, sError)
            ' validaNumericoPositivo can accept a value and still return text in sError. That text
            ' is shown in red as a warning, but Next and Finish are not disabled. With no text,
            ' the page's help text is restored in normal color.
            If bRest Then
                If (sError.Length > 0) Then
                    Me.Wizard1.labDescription.Text = sError
                    Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Else
                    Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                    Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
                End If
            Else
                Me.Wizard1.labDescription.Text = sError
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.Wizard1.CurrentPage.NextEnabled = False
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Return
            End If
        End If
        '-- now layer to overlay
        If (Me._cmbLay2.SelectedIndex < 0) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub cmbLay2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _cmbLay2.SelectedIndexChanged
        Me.finalChangeTextBoxPage2()
    End Sub
#End Region

    ''' <summary>
    ''' Each priority option only swaps page 2's help text; FinishClick reads the checked states
    ''' later. opHigh reacts to CheckedChanged rather than Click, so its text is also set when it
    ''' becomes unchecked.
    ''' </summary>
    Private Sub opErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _opErase.Click
        'NONE
        Me.WizardPage2.HelpText = App.ResourceLoader.GetString(228570)
    End Sub
    Private Sub opLow_Click(sender As System.Object, e As System.EventArgs) Handles _opLow.Click
        'LOW
        Me.WizardPage2.HelpText = App.ResourceLoader.GetString(228782)
    End Sub

    Private Sub opSame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _opSame.Click
        'SAME
        Me.WizardPage2.HelpText = App.ResourceLoader.GetString(229110)
    End Sub

    Private Sub opHigh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _opHigh.CheckedChanged
        'HIGH
        Me.WizardPage2.HelpText = App.ResourceLoader.GetString(229550)
    End Sub


End Class
End Namespace
