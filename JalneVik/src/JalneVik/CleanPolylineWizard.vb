' A wizard form that takes a polyline layer, a fuzzy tolerance, an output feature class and an
' optional overlaps output, then runs App.FeatureClassBuilder.CleanPolylines and adds the results
' to the focus map. The constructor fills the layer combo. Picking a layer seeds the tolerance and
' units, and the browse buttons store output descriptions in pOutFeatClass1 and pOutFeatClass2.
' The small validators switch Next or Finish on the current page and run again on edits and page
' moves. FinishClicked reads all of this state, deletes outputs marked for replacement, checks the
' input and an allowance, runs the cleaning, shows a result dialog and closes the wizard.
Imports System.Runtime.InteropServices
Imports System.Math
Imports NorlaTro

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.editor


Namespace JalneVik
Partial Public Class CleanPolylineWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Description of the cleaned output class chosen through BrowseOutput in cmdResultShape_Click;
    ''' FinishClicked uses its fullName, replace flag and location fields.
    ''' </summary>
    Dim pOutFeatClass1 As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Same for the overlaps output. FinishClicked checks its replace flag only when overlaps
    ''' are requested.
    ''' </summary>
    Dim pOutFeatClass2 As App.AppContext.DatasetNameInfo


    ''' <summary>
    ''' Loads layer names from a pipe-delimited resource list into cmbLay. When the lookup returns
    ''' Nothing or an empty collection, a message is shown and the form is closed.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

        Dim l As Integer
        Dim names As New Collection
        Dim h As Integer
        Dim pipeDelimNames As String = App.ResourceLoader.GetString(9338)
        names = App.LayerLookup.GetLayerNames(pipeDelimNames)
        If names Is Nothing Then
            Dim result As MsgBoxResult
            result = MsgBox(App.ResourceLoader.GetString(203921), , App.ResourceLoader.GetString(203980))
            'GetLayers returns nothing on error, in case of error return
            Me.Close()
        ElseIf names.Count = 0 Then ' no applicable layers, return 
            Dim result As MsgBoxResult
            result = MsgBox(App.ResourceLoader.GetString(203921), , App.ResourceLoader.GetString(203980))
            Me.Close()
            Return
        Else
            ' Collection is 1-based, so the loop runs from 1 to Count inclusive.
            For l = 1 To names.Count
                h = Me.cmbLay.Items.Add(names.Item(l))
            Next
            ' Pages 1 and 3 share one help text resource; page 2 has its own.
            Me.WizardPage1.HelpText = App.ResourceLoader.GetString(9386)
            Me.WizardPage2.HelpText = App.ResourceLoader.GetString(277491)
            Me.WizardPage3.HelpText = App.ResourceLoader.GetString(9386)
        End If
    End Sub


    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub KeyShortcuts(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                App.HelpNative.OpenHtmlHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(291465))
        End Select
    End Sub

    Private Sub HelpClicked() Handles Wizard1.HelpClick
        App.HelpNative.OpenHtmlHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(291465))
    End Sub

    Private Sub cmdCancel_Click() Handles Wizard1.CancelClick
        Dim iret As MsgBoxResult
        ' Only a Yes answer closes the form; No leaves every choice as it was.
        iret = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, App.ResourceLoader.GetString(203440))
        If iret = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' When leaving page 2 the tolerance check runs again, and when leaving page 3 the overlaps
    ''' check runs again; page 1 is gated by EnableBtnResultShape.
    ''' </summary>
    Private Sub okButton_Click(ByVal thePage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If thePage Is Me.WizardPage2 Then
            labS0_LostFocus()
        ElseIf thePage Is Me.WizardPage3 Then
            labOverlaps_LostFocus()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: outputs marked for replacement are deleted before the input is checked.
    ''' The input must pass ValidateFeatureClass and the count-based allowance before CleanPolylines
    ''' runs. Every path that reaches the result dialog closes the wizard afterwards.
    ''' </summary>
    Private Sub FinishClicked() Handles Wizard1.FinishClick

        Dim pApp As IApplication
        pApp = CType(App.AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument
        pMxDoc = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Dim resp As DialogResult

        Try
            Dim sWzName As String = Me.Text
            Dim sLayer As String = Me.cmbLay.Text
            Dim newLayerFullName As String = pOutFeatClass1.fullName
            ' On a failed delete, the message turns red, txtResult is cleared and the method
            ' returns with the wizard still open, so another output can be picked.
            If pOutFeatClass1.classReplace = True Then
                If App.AppContext.DeleteFeatureClass(pOutFeatClass1.locationPath, pOutFeatClass1.baseName, pOutFeatClass1.locationCategory) = False Then
                    Me.Wizard1.labDescription.Text = App.ResourceLoader.GetString(203465) & pOutFeatClass1.fullName & App.ResourceLoader.GetString(203500)
                    Me.Wizard1.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Return
                End If
            End If

            Dim fuzzyTolerance As Double
            ' CDbl uses the current culture; empty or non-numeric text throws, and the Catch below
            ' reports it without closing the wizard.
            fuzzyTolerance = CDbl(_txtFuzzy.Text)

            Dim bOutputOveraps As Boolean
            Dim outputOverlapsShapeFullName As String
            ' When overlaps are not requested, an empty name is passed to CleanPolylines.
            If _chkOverlaps.Checked = True Then
                bOutputOveraps = True
                outputOverlapsShapeFullName = pOutFeatClass2.fullName
            Else
                bOutputOveraps = False
                outputOverlapsShapeFullName = ""
            End If

            ' This check runs only when the overlaps box is checked, using whatever BrowseOutput
            ' last stored.
            If bOutputOveraps = True AndAlso pOutFeatClass2.classReplace = True Then
                If App.AppContext.DeleteFeatureClass(pOutFeatClass2.locationPath, pOutFeatClass2.baseName, pOutFeatClass2.locationCategory) = False Then
                    Me.Wizard1.labDescription.Text = App.ResourceLoader.GetString(203465) & pOutFeatClass2.fullName & App.ResourceLoader.GetString(203500)
                    Me.Wizard1.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Return
                End If
            End If

            Dim errMess As String = String.Empty
            Dim Wait As New App.ResultLogoForm
            Wait.Text = sWzName
            Dim theAddedLayer As IFeatureClass = Nothing

            ' The layer is found again by its display name in the combo, not by index.
            Dim pIFLay As IFeatureLayer = App.LayerLookup.GetFeatureLayer(sLayer)
            Dim pInFC As IFeatureClass = pIFLay.FeatureClass
            Dim ptempFeatureClass As IFeatureClass = Nothing

            ' On failure errMess holds the reason. The result dialog shows it, placed 20 pixels
            ' above and left of the wizard, and then the wizard closes.
            If App.KeyTable.ValidateFeatureClass(pInFC, errMess, Nothing) Then
            Else
                Wait.ResultLabel.Text = errMess
                Wait.StartPosition = FormStartPosition.Manual
                Wait.Left = Me.Left - 20
                Wait.Top = Me.Top - 20
                Wait.Owner = Me.Owner
                resp = Wait.ShowDialog()
                Wait.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If


            Dim msgTitle As String
            Dim Response As Boolean
            Dim CloseForm As Boolean
            msgTitle = App.ResourceLoader.GetString(155480)
            ' A log entry with the wizard name is written before the allowance check, so refused
            ' runs are logged as well.
            Response = App.DialogHelper.WriteLog(msgTitle, sWzName, True)
            ' The check code is built from the constant 100 and the input's total feature count,
            ' because FeatureCount(Nothing) counts every feature. When that is not allowed, a
            ' limit message is shown, the end is logged and the wizard closes without processing.
            If App.KeyTable.IsAllowed(App.KeyTable.GetCheckCode(100, pInFC.FeatureCount(Nothing))) = False Then
                CloseForm = App.NativeMethods.ShowLimitMessage(sWzName)
                msgTitle = App.ResourceLoader.GetString(54127)
                Response = App.DialogHelper.WriteLog(msgTitle, sWzName, True)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
                Wait.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If

            ' A Nothing result means the cleaning failed. When overlaps are requested,
            ' ptempFeatureClass is afterwards treated as the overlaps class to add to the map.
            theAddedLayer = App.FeatureClassBuilder.CleanPolylines(pInFC, newLayerFullName, App.ResourceLoader.GetString(58129), fuzzyTolerance, App.ResourceLoader.GetString(54199), True, bOutputOveraps, outputOverlapsShapeFullName, ptempFeatureClass)
            If theAddedLayer IsNot Nothing Then
                App.LayerLookup.AddLayerToMap(theAddedLayer, pMap)
                If bOutputOveraps = True Then
                    ' The overlaps layer is added only when the call left a class in
                    ' ptempFeatureClass.
                    If ptempFeatureClass Is Nothing Then
                    Else
                        App.LayerLookup.AddLayerToMap(ptempFeatureClass, pMap)
                    End If
                End If
                Wait.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                msgTitle = App.ResourceLoader.GetString(54127)
                Response = App.DialogHelper.WriteLog(msgTitle, sWzName, True)
                msgTitle = App.ResourceLoader.GetString(54036)
                App.DialogHelper.WriteLog(msgTitle, "", False)
            Else
                ' A generic failure text is used when no message was collected in errMess.
                If errMess = String.Empty Then
                    Wait.ResultLabel.Text = App.ResourceLoader.GetString(203690)

                Else
                    Wait.ResultLabel.Text = errMess
                End If
                msgTitle = App.ResourceLoader.GetString(54021)
                Response = App.DialogHelper.WriteLog(msgTitle, sWzName, True)
                msgTitle = App.ResourceLoader.GetString(54036)
                App.DialogHelper.WriteLog(msgTitle, "", False)
            End If
            ' The result dialog opens modally at the wizard's own position and under the same
            ' owner, and the wizard closes after it is dismissed.
            Wait.StartPosition = FormStartPosition.Manual
            Wait.Left = Me.Left
            Wait.Top = Me.Top
            Wait.Owner = Me.Owner
            resp = Wait.ShowDialog()
            Wait.Dispose()
            Me.Close()
            Me.Finalize()
            Return
        Catch ex As Exception
            ' Any exception is shown in a critical message box titled with the wizard name, and
            ' the wizard stays open.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a layer reveals the output controls and seeds the tolerance with GetMinDimension
    ''' of the layer's class, formatted with a resource format string. The unit label comes from the
    ''' class's spatial reference, and then Next is re-evaluated.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim pinFLay As IFeatureLayer = App.LayerLookup.GetFeatureLayer(cmbLay.Text)
        Dim pinFClass As IFeatureClass = pinFLay.FeatureClass
        Dim minDimension As Double
        minDimension = App.NativeMethods.GetMinDimension(pinFClass)
        Me._txtFuzzy.Text = minDimension.ToString(App.ResourceLoader.GetString(227366))
        Dim pgeoDataset As IGeoDataset = pinFClass
        Dim pOutSR As ISpatialReference2 = pgeoDataset.SpatialReference
        Me._lblUnits.Text = App.NativeMethods.GetUnitsName(pOutSR)
        EnableBtnResultShape()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be browsed for after a layer is chosen.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), , App.ResourceLoader.GetString(148))
            Return
        End If

        ' Cancelling the dialog empties txtResult, which disables Next again through
        ' EnableBtnResultShape.
        If App.AppContext.BrowseOutput(App.ResourceLoader.GetString(203880), pOutFeatClass1, Me) Then ' only executes if user presses "OK" on dialog
            txtResult.Text = pOutFeatClass1.fullName
        Else
            txtResult.Text = String.Empty
        End If
        EnableBtnResultShape()
    End Sub

    ''' <summary>
    ''' Next is enabled only when both a layer and a non-empty output path are present.
    ''' </summary>
    Private Sub EnableBtnResultShape()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub


    'Step 2


    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _txtFuzzy.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        ' Setting Handled to True suppresses the key, so the filter decides which characters reach
        ' the box.
        e.Handled = App.NativeMethods.FilterNumericKey(tb, e.KeyChar, False)
    End Sub
    Private Sub txtFuzzy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _txtFuzzy.TextChanged
        ' Every edit revalidates at once, so Next follows the current text.
        labS0_LostFocus()
    End Sub

    ''' <summary>
    ''' Restores the layer-derived default tolerance; with no layer selected it only revalidates.
    ''' </summary>
    Private Sub btnFuzzyReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnFuzzyReset.Click

        If Me.cmbLay.SelectedIndex = -1 Then

        Else
            Dim pinFLay As IFeatureLayer = App.LayerLookup.GetFeatureLayer(Me.cmbLay.Text)
            Dim pinFClass As IFeatureClass = pinFLay.FeatureClass
            Dim minDimension As Double
            minDimension = App.NativeMethods.GetMinDimension(pinFClass)
            Me._txtFuzzy.Text = minDimension.ToString(App.ResourceLoader.GetString(227366))
        End If

        labS0_LostFocus()

    End Sub

    ''' <summary>
    ''' Validates the tolerance against the selected layer. With no layer selected, Next is simply
    ''' enabled. When ValidateTolerance accepts the value but gives a reason, the reason is shown in
    ''' red as a warning and Next stays enabled. A rejection shows the reason and disables Next.
    ''' </summary>
    Private Sub labS0_LostFocus()

        Dim reason As String = String.Empty

        If Me.cmbLay.SelectedIndex <> -1 Then
            Dim Response As Boolean = App.AppContext.ValidateTolerance(Me.cmbLay.Text, Me._txtFuzzy.Text, reason)

            If Response = True Then
                If reason.Length > 0 Then
                    Me.Wizard1.labDescription.Text = reason
                    Me.Wizard1.labDescription.ForeColor = Color.Red

                Else
                    Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                    Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Me.Wizard1.labDescription.Text = reason
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.Wizard1.CurrentPage.NextEnabled = False
                Return
            End If

        End If

        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' The overlaps path controls are shown only while the box is checked, and the Finish state is
    ''' recomputed either way.
    ''' </summary>
    Private Sub chkOverlaps_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles _chkOverlaps.CheckedChanged
        If Me._chkOverlaps.Checked = True Then
            Me._txtOverlaps.Visible = True
            Me.cmdOverlapShape.Visible = True
            Me.labOverlaps.Visible = True
        Else
            Me._txtOverlaps.Visible = False
            Me.cmdOverlapShape.Visible = False
            Me.labOverlaps.Visible = False
        End If

        labOverlaps_LostFocus()
    End Sub

    Private Sub cmdOverlapShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOverlapShape.Click
        If App.AppContext.BrowseOutput(App.ResourceLoader.GetString(291500), pOutFeatClass2, Me) Then ' only executes if user presses "OK" on dialog
            Me._txtOverlaps.Text = Me.pOutFeatClass2.fullName
        End If

        ' Choosing the same path as the cleaned output only shows a red message; the Finish state
        ' below is decided without comparing the two paths.
        If Me._txtOverlaps.Text = Me.txtResult.Text Then
            Me.Wizard1.labDescription.Text = App.ResourceLoader.GetString(263562)
            Me.Wizard1.labDescription.ForeColor = Color.Red
        End If
        labOverlaps_LostFocus()
    End Sub

    ''' <summary>
    ''' Finish is disabled only while overlaps are requested with an empty path; in every other case
    ''' it is enabled.
    ''' </summary>
    Private Sub labOverlaps_LostFocus()
        Dim reason As String = String.Empty
        If Me._chkOverlaps.Checked = True Then
            If Me._txtOverlaps.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
