' A two-page wizard form lets the user pick a source layer and an output class, then a target
' layer and a distance tolerance, and builds a near-features class from them. The constructor
' fills both layer combos from the same layer-name lookup. The selection and text handlers on each
' page reveal more controls and recompute whether Next or Finish may be enabled. Choosing the
' target layer sets a default tolerance from the combined extents of both layers. Finish runs the
' checks and the build, adds the result to the focus map, reports the outcome in a result dialog
' and closes the wizard.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools

Namespace JalneVik
Public Class NearFeatureWizard
    ''' <summary>
    ''' The output class description, filled by SelectOutputClass in cmdResultShape_Click and read
    ''' in btnFinish_Click; its fullName is also copied into txtResult, whose emptiness decides
    ''' whether Next is enabled.
    ''' </summary>
    Dim resultFC As App.AppContext.DatasetNameInfo

    Public Sub New()
        ' Lets pending window messages be processed before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()
        Me.InitializeComponent()

        ''' Look for any polygon layers in the map
        'Get the array for polygon layers
        Dim i As Integer
        Dim pFLName As Collection = New Collection
        ' The lookup result is checked for both Nothing and an empty collection; either case shows
        ' a message and closes the wizard before any combo is filled.
        pFLName = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(129704))
        If pFLName Is Nothing Then
            MsgBox("No Layer Compatible." & "You need a polygon file Layer in the map.", MsgBoxStyle.OkOnly, "Attention")
            Me.Close()
            Exit Sub
        End If
        If (pFLName.Count = 0) Then
            Dim bb As MsgBoxResult
            bb = MsgBox("No Layer Compatible." & "You need a polygon file Layer in the map.", MsgBoxStyle.OkOnly, "Attention")
            Me.Close()
            Exit Sub
        End If
        ' The Collection is one-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To pFLName.Count
            Me.SourceLayerCombo.Items.Add(pFLName(i))
        Next i
        ''' Look for any polygon layers in the map
        'Get the array for polygon layers
        pFLName = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(129704))
        ' The target combo repeats the same lookup and the same two guards, so both pages offer
        ' the same layer names.
        If pFLName Is Nothing Then
            MsgBox("No Layer Compatible." & "You need a polygon file Layer in the map.", MsgBoxStyle.OkOnly, "Attention")
            Me.Close()
            Exit Sub
        End If
        If (pFLName.Count = 0) Then
            Dim bb As MsgBoxResult
            bb = MsgBox("No Layer Compatible." & "You need a polygon file Layer in the map.", MsgBoxStyle.OkOnly, "Attention")
            Me.Close()
            Exit Sub
        End If
        For i = 1 To pFLName.Count
            Me.TargetLayerCombo.Items.Add(pFLName(i))
        Next i

        'Sets the predefined descriptions on the wizard pages
        Me.SourcePage.HelpText = "Select the Feature Class of reference"
        ' The tolerance page reuses the source page text; ControlStatusFinish copies
        ' CurrentPage.HelpText into the description label, so this is what the second page shows
        ' once Finish is enabled.
        Me.TolerancePage.HelpText = Me.SourcePage.HelpText
    End Sub

    'Shortcut to help
    Private Sub NearFeatureWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' F1 here and the wizard's Help button in CallHelp open the same help topic, using this
        ' form's window handle.
        If e.KeyCode = Keys.F1 Then
            App.HelpNative.ShowHelp(Me.Handle.ToInt32, "idh_graphicConverter_to_regions.htm")
        End If
    End Sub

    'Call help
    Private Sub CallHelp() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, "idh_graphicConverter_to_regions.htm")
    End Sub

    'Quit the wizard
    Private Sub btnCancel_Click() Handles MainWizard.CancelClick
        Dim vbResult As MsgBoxResult
        vbResult = MsgBox("Are you sure to quit the Wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Quit Near Features Wizard")
        ' Only Yes closes the form; No leaves the wizard open on its current page.
        If vbResult = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' When the page passed with OnMoveNext is the tolerance page, the Finish state is
        ' recalculated from the current target selection and tolerance text.
        If page Is Me.TolerancePage Then
            ControlStatusFinish()
        End If
    End Sub

    'Create the near features
    Private Sub btnFinish_Click() Handles MainWizard.FinishClick
        Dim pProDlg As App.ResultLogoForm
        Dim pApp As IApplication = App.AppContext.MxApplication
        Dim pHelopFC As IFeatureClass
        Dim pHelpObj As IFeatureLayer
        Dim pFCBase As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pFCResult As IFeatureClass
        Dim strTitle As String = Me.Text
        Dim ResName As String
        Dim strNFCName1 As String
        Dim strNFCName2 As String
        Dim dblTolerance As Double

        strNFCName1 = Me.SourceLayerCombo.Text
        strNFCName2 = Me.TargetLayerCombo.Text

        dblTolerance = Convert.ToDouble(ToleranceTextBox.Text)

        ResName = resultFC.fullName

        Dim strErr As String

        ' When replacement of an existing class was chosen, it is deleted first; if that fails,
        ' the label turns red, the output name is cleared and the wizard stays open so a new
        ' output can be picked.
        If resultFC.classReplace Then
            If Not App.AppContext.DeleteExistingClass(resultFC.locationPath, resultFC.baseName, resultFC.locationCategory) Then
                MainWizard.labDescription.Text = "Result file, " & resultFC.fullName & ", no more exist. Select new shape file."
                MainWizard.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        strErr = String.Empty

        'Start operation
        pProDlg = New App.ResultLogoForm
        pProDlg.Text = strTitle

        ' Layers are looked up again by combo text, so the names in the combos must still match
        ' layers in the map when Finish is pressed.
        pFLayer = App.LayerLookup.GrabLayer(strNFCName1)
        pFCBase = pFLayer.FeatureClass
        pHelpObj = App.LayerLookup.GrabLayer(strNFCName2)
        pHelopFC = pHelpObj.FeatureClass

        ' On failure strErr carries the message for the result dialog, which opens 20 pixels up
        ' and left of the wizard, and the wizard closes without building anything.
        If Not App.KeyTable.ew(pFCBase, strErr, pHelopFC) Then
            pProDlg.ResultLabel.Text = strErr
            pProDlg.StartPosition = FormStartPosition.Manual
            pProDlg.Left = Me.Left - 20
            pProDlg.Top = Me.Top - 20
            pProDlg.Owner = Me.Owner
            Dim vbResult As DialogResult
            vbResult = pProDlg.ShowDialog
            pProDlg.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        Dim bCanceld As Boolean
        ' The progress message is raised here; each path below makes further ShowMessage calls,
        ' ending with one that has an empty title and False.
        bCanceld = App.DialogHelper.ShowMessage("Near Features Creation in progress.....", strTitle, True)

        ' Both feature counts go through the same pair of KeyTable calls; if either fails, nothing
        ' is built, the result dialog is disposed unshown and the wizard closes.
        If Not App.KeyTable.gc(App.KeyTable.fc(100, pFCBase.FeatureCount(Nothing))) Or Not App.KeyTable.gc(App.KeyTable.fc(100, pHelopFC.FeatureCount(Nothing))) Then
            bCanceld = App.NativeMethods.ht(strTitle)
            bCanceld = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), strTitle, True)
            bCanceld = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            pProDlg.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        ' The full output name from resultFC and the tolerance from the second page are passed to
        ' the build; a Nothing return takes the failure branch.
        pFCResult = App.BufferBuilder.NearFeature(pFCBase, pHelopFC, ResName, dblTolerance)
        If Not pFCResult Is Nothing Then
            App.LayerLookup.AddFeatureClassToMap(pFCResult, pMap)
            pProDlg.ResultLabel.Text = "Near Features Creation Successfull"
            bCanceld = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), strTitle, True)
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
        Else
            ' strErr holds whatever the earlier KeyTable check left in it; when that is empty, the
            ' generic cancel text is shown instead.
            If strErr = String.Empty Then
                pProDlg.ResultLabel.Text = "Near Features Creation CANCEL"
            Else
                pProDlg.ResultLabel.Text = strErr

            End If
            bCanceld = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), strTitle, True)
            bCanceld = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
        End If

        ' Unlike the early failure path, the result dialog opens exactly over the wizard.
        pProDlg.StartPosition = FormStartPosition.Manual
        pProDlg.Left = Me.Left
        pProDlg.Top = Me.Top
        pProDlg.Owner = Me.Owner

        Dim dlgres As DialogResult
        dlgres = pProDlg.ShowDialog
        pProDlg.Dispose()

        Me.Close()

        ' The document and map references are shared with the host and are left for it to manage.

    End Sub

#Region "Sub Form First Page"
    'Enable ShapeEditor
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SourceLayerCombo.SelectedIndexChanged
        ' Picking a source layer reveals the output controls, but Next stays disabled until an
        ' output name is also present.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.SourceLayerLabel.Visible = True

        Me.ControlStatusNext()
    End Sub
    Private Sub cmdResultShape_Click(sender As Object, e As System.EventArgs) Handles cmdResultShape.Click
        Dim stSavFile As String

        ' Without a source layer the output dialog is not opened.
        If Me.SourceLayerCombo.SelectedIndex < 0 Then
            MsgBox("you don't select the layer. " & "First select a layer.", MsgBoxStyle.OkOnly, "Attention")

            Exit Sub
        End If

        stSavFile = "Choose a path and name for the new layer."
        ' When the dialog is cancelled the output text is emptied, which disables Next in the
        ' ControlStatusNext call below.
        If App.AppContext.SelectOutputClass(stSavFile, resultFC, Me) Then
            txtResult.Text = resultFC.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Me.ControlStatusNext()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a source layer is selected and txtResult is non-empty; either
    ''' missing condition disables it.
    ''' </summary>
    Private Sub ControlStatusNext()
        If Me.SourceLayerCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub
#End Region

#Region "Sub Form Second Page"
    Private Sub cmbLay1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TargetLayerCombo.SelectedIndexChanged
        Try
            Dim pFLayer As IFeatureLayer
            Dim pFLayer1 As IFeatureLayer
            Dim pGeoDs As IGeoDataset
            Dim pGeoDs1 As IGeoDataset
            Dim pTestObject As ESRI.ArcGIS.Geodatabase.IFeatureClass

            pFLayer = App.LayerLookup.GrabLayer(Me.SourceLayerCombo.Text)
            pTestObject = pFLayer.FeatureClass

            pGeoDs = CType(pTestObject, IGeoDataset)
            Dim pSR As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDs.SpatialReference
            Dim pEnvelope As IEnvelope = pGeoDs.Extent
            ' An empty source extent gives no size to derive a tolerance from, so the wizard
            ' closes.
            If pEnvelope.IsEmpty = True Then
                Me.Close()
                MsgBox("Not valid Extent Value", MsgBoxStyle.Information, "Attention")
                Exit Sub
            End If
            pFLayer1 = App.LayerLookup.GrabLayer(Me.TargetLayerCombo.Text)
            pGeoDs1 = CType(pFLayer1, IGeoDataset)
            Dim pEnvelope1 As IEnvelope = pGeoDs1.Extent
            If pEnvelope1.IsEmpty = True Then
                Me.Close()
                MsgBox("Not valid Extent Value", MsgBoxStyle.Information, "Attention")
                Exit Sub
            End If

            Dim pSR1 As ESRI.ArcGIS.Geometry.ISpatialReference
            pSR1 = pGeoDs.SpatialReference
            ' The target envelope is projected into the source spatial reference before the union,
            ' so the combined extent and the units shown come from one reference system.
            pEnvelope1.Project(pSR)

            pEnvelope.Union(pEnvelope1)

            Dim dblTolerance As Double
            Dim strUnits As String

            ' The tolerance is one fiftieth of the longer side of the combined extent; for a 5000
            ' by 2000 union, Width wins and the tolerance is 5000 / 50 = 100.
            If pEnvelope.Width > pEnvelope.Height Then
                dblTolerance = pEnvelope.Width / 50
            Else
                dblTolerance = pEnvelope.Height / 50
            End If

            'descrive Unita
            strUnits = App.NativeMethods.GetUnits(pSR)

            ' The all-# format has no decimal places, so 12.6 shows as "13", and any value under
            ' 0.5 gives an empty string, which keeps Finish disabled.
            Me.ToleranceTextBox.Text = dblTolerance.ToString("###########")
            Me.UnitsLabel.Text = strUnits

            Me.ToleranceTextBox.Visible = True
            Me.labTolerance.Visible = True
            Me.UnitsLabel.Visible = True

            ControlStatusFinish()
        Catch ex As Exception
            ' Any exception during the extent work is shown as a message, and the tolerance
            ' controls stay as they were.
            MsgBox(ex.Message, MsgBoxStyle.Information, "Attention")
            Exit Try
        End Try
    End Sub

    Private Sub txtPolygon_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim tb As TextBox = sender
        Dim ch As Char = e.KeyChar
        ' When FilterNumericKey returns True, the keystroke is discarded.
        e.Handled = App.NativeMethods.FilterNumericKey(tb, ch, False)
    End Sub
    ''' <summary>
    ''' Every edit re-evaluates Finish, so clearing the box disables it at once.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(sender As Object, e As System.EventArgs) Handles ToleranceTextBox.TextChanged
        ControlStatusFinish()
    End Sub
    ''' <summary>
    ''' Finish needs a target layer and a non-empty tolerance; only when both are present is the
    ''' label reset to the page help text in the normal colour, clearing the red text from a failed
    ''' delete.
    ''' </summary>
    Private Sub ControlStatusFinish()

        If Me.TargetLayerCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.ToleranceTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub
#End Region

    Private Sub NearFeatureWizard_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
End Namespace
