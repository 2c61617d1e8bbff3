' Builds a new feature class from a polygon layer in the current map, using a distance and an area
' tolerance, through a two-page wizard. The constructor fills the layer list. Page one needs a
' layer and an output dataset before Next is enabled. Page two needs a nonzero distance before
' Finish is enabled. On Finish the source class is checked, the routine runs, any result is added
' to the focus map and the outcome is shown and logged. pResult is the state shared between the
' save dialog and Finish.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Namespace JalneVik

Public Class AggregatePolygonsWizard

#Region "Class constructor"

    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer. 
        InitializeComponent()

        Dim iPage As Integer

        Dim pFeatLayers As New Collection

        ' The lookup may return Nothing or an empty collection. Both cases show the same message
        ' and close the form, so the wizard only proceeds with at least one layer listed.
        pFeatLayers = App.LayerLookup.FeatureLayersFromMapFromName(gnMsg22)

        If (pFeatLayers Is Nothing) Then
            Dim zResp As MsgBoxResult = MsgBox(gnMsg3, MsgBoxStyle.OkOnly, gnMsg4)

            Me.Close()
            Exit Sub
        ElseIf (pFeatLayers.Count = 0) Then 'Metodo para contar layers
            MsgBox(gnMsg3, MsgBoxStyle.OkOnly, gnMsg4)

            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For iPage = 1 To pFeatLayers.Count
            Me.cmbLay.Items.Add((pFeatLayers.Item(iPage)))
        Next
        FirstPage.HelpText = gnMsg5
        SecondPage.HelpText = FirstPage.HelpText
  
    End Sub

#End Region

#Region "Variables"

    Private pOutputPath As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Filled by the save dialog in cmdResultShape_Click. Finish reads its fullName, classReplace
    ''' and location fields, so Finish depends on that dialog having succeeded first.
    ''' </summary>
    Private pResult As App.AppContext.DatasetNameInfo

#End Region

#Region "Wizard"

    Private Sub KeyDown1(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button, with this window's
                ' handle as owner.
                App.HelpNative.HtmlHelp(Me.Handle.ToInt32, gnmsgHelpTool)
        End Select
    End Sub

    Private Sub PageWizard_HelpClick() Handles PageWizard.HelpClick
        App.HelpNative.HtmlHelp(Me.Handle.ToInt32, gnmsgHelpTool)
    End Sub

    Private Sub PageWizard_CancelClick() Handles PageWizard.CancelClick
        ' Only a Yes answer closes the form; No leaves the wizard and its entries untouched.
        Dim zResp As MsgBoxResult = MsgBox(gnMsg0, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gnMsg1)

        If (zResp = MsgBoxResult.Yes) Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal next_page As NorlaTro.WizardPage) Handles PageWizard.OnMoveNext

        ' Validating on arrival makes the Finish button reflect values that were typed before the
        ' page was shown.
        If (next_page Is SecondPage) Then CheckWizStep02()

    End Sub

#End Region ' wizard

#Region "Finish"

    Private Sub PageWizard_FinishClick() Handles PageWizard.FinishClick

        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        Dim pLayerOL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim m_pFeatClass As IFeatureClass
        Dim sOut As String
        Dim m_pOutFeatClass As IFeatureClass
        Dim bCloseRes As Boolean

        pApp = App.AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim sOperationName As String
        sOperationName = Me.Text

        pLayerOL = App.LayerLookup.FeatureLayer((Me.cmbLay.Text))

        m_pFeatClass = pLayerOL.FeatureClass

        sOut = pResult.fullName

        ' When the replace flag is set and the lookup reports no such dataset, the message goes to
        ' the wizard's description label and the output text is cleared. The form then stays open
        ' without running anything.
        If pResult.classReplace Then
            If App.AppContext.Exist(pResult.locationPath, _
                                pResult.baseName, _
                                pResult.locationCategory) = False Then

                PageWizard.labDescription.Text = gnMsg6 & pResult.fullName & gnMsg7
                PageWizard.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim aggregationDistance As Double

        ' Parsing is safe to attempt here because CheckWizStep02 only enables Finish for
        ' non-empty, nonzero text.
        aggregationDistance = Convert.ToDouble(Me.ToleranceTextBox.Text)

        Dim dAreaTolerance As Double
        ' With no area entered, the tolerance is twice the squared distance. For example, a
        ' distance of 5 gives 5*5*2 = 50.
        If Me.AreaTextBox.Text = String.Empty Then
            dAreaTolerance = (aggregationDistance * aggregationDistance * 2)
        Else
            dAreaTolerance = Convert.ToDouble(Me.AreaTextBox.Text)
        End If

        Dim sErr As String = String.Empty
        Dim dlgConsole As New App.ResultLogoForm

        dlgConsole.Text = sOperationName

        ' If the source class fails this check, sErr is shown in the result dialog, placed 20
        ' pixels up and left of the wizard. The form then closes without starting the log or
        ' running the routine.
        If Not (App.KeyTable.ValidateFiledGeometryMultipatch(m_pFeatClass, sErr, Nothing)) Then
            dlgConsole.ResultLabel.Text = sErr
            dlgConsole.StartPosition = FormStartPosition.Manual
            dlgConsole.Left = Me.Left - 20
            dlgConsole.Top = Me.Top - 20
            dlgConsole.Owner = Me.Owner
            dlgConsole.ShowDialog()
            dlgConsole.Dispose()

            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        ' The start entry is written before the record check. Each later exit writes a final entry
        ' under resource 54036.
        Dim bStartRes As Boolean = App.DialogHelper.WriteLog(App.ResourceLoader.GetString(155480), sOperationName, True)

        'Checking Layer Records
        If (App.KeyTable.CheckRecordCount(App.KeyTable.FeatureLayerRecordsCountHavegtr(100, m_pFeatClass.FeatureCount(Nothing))) = False) Then
            bCloseRes = App.NativeMethods.CloseLogErrors(sOperationName)

            App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54127), sOperationName, True)
            App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)

            dlgConsole.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        ' Returns the new class, or Nothing with sErr possibly set. Both outcomes are handled
        ' below.
        m_pOutFeatClass = App.AppPaths.CreateOverlappingRegionsOrSplitAreas(m_pFeatClass, _
                                                 sOut, _
                                                 aggregationDistance, _
                                                 dAreaTolerance, _
                                                 sErr)

        ' Success adds the class to the focus map and logs under 54127. Failure shows sErr, or a
        ' generic message when sErr is empty, and logs under 54021.
        If Not m_pOutFeatClass Is Nothing Then
            App.LayerLookup.AddFeatureClassToMap(m_pOutFeatClass, pMap)

            dlgConsole.ResultLabel.Text = gnMsg10
            Dim bPrivateRes As Boolean = App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54127), sOperationName, True)
            Dim bCloseLogRes As Boolean = App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
        Else
            If (sErr = String.Empty) Then
                dlgConsole.ResultLabel.Text = gnMsg11
            Else
                dlgConsole.ResultLabel.Text = sErr
            End If

            Dim bPrivateRes As Boolean = App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54021), sOperationName, True)
            Dim bCloseLogRes As Boolean = App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
        End If

        ' The dialog is aligned to the wizard's top-left corner and shown modally. The wizard
        ' closes only after the user dismisses it.
        dlgConsole.StartPosition = FormStartPosition.Manual
        dlgConsole.Left = Me.Left
        dlgConsole.Top = Me.Top
        dlgConsole.Owner = Me.Owner
        dlgConsole.ShowDialog()
        dlgConsole.Dispose()

        Me.Close()
        ' The document and map references are shared with the host and are left for it to manage.
    End Sub

#End Region ' finish

#Region "Second step"

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the distance text is non-empty and
    ''' parses to something other than zero. Input such as "0.0" therefore also keeps Finish
    ''' disabled.
    ''' </summary>
    Private Sub CheckWizStep02()

        If Me.cmbLay.SelectedIndex < 0 Then
            PageWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If (Me.ToleranceTextBox.Text = String.Empty) Then
            PageWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Convert.ToDouble(Me.ToleranceTextBox.Text) = 0 Then
            PageWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        PageWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Re-evaluated on every edit, so clearing the distance immediately disables Finish.
    ''' </summary>
    Private Sub txtSearchDistance_TextChanged(sender As Object, e As EventArgs) Handles ToleranceTextBox.TextChanged
        CheckWizStep02()
    End Sub

    ''' <summary>
    ''' The helper's result becomes e.Handled, so a True return suppresses the typed character.
    ''' </summary>
    Private Sub txtAreaHoles_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim KeyAscii As Char
        Dim sTxt As Windows.Forms.TextBox = sender

        KeyAscii = e.KeyChar
        e.Handled = App.NativeMethods.ValidateKeyNumberPress(sTxt, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' The optional area box gets the same key filter as the distance box.
    ''' </summary>
    Private Sub txtResult_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AreaTextBox.KeyPress
        Dim KeyAscii As Char
        Dim sTxt As Windows.Forms.TextBox = sender

        KeyAscii = e.KeyChar
        e.Handled = App.NativeMethods.ValidateKeyNumberPress(sTxt, KeyAscii, False)
    End Sub

#End Region

#Region "First set"

    ''' <summary>
    ''' Choosing a layer reveals the output controls and shows the units of the layer's spatial
    ''' reference beside the inputs. It then rechecks whether Next may be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.ResultCaption.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        Dim pFeatLayerOL As IFeatureLayer
        Dim pFeatClass As IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference2

        ' The layer is looked up again by its displayed name rather than kept from the
        ' constructor's collection.
        pFeatLayerOL = App.LayerLookup.FeatureLayer(Me.cmbLay.Text)

        pFeatClass = pFeatLayerOL.FeatureClass
        pGeoDataset = pFeatClass
        pSpatRef = pGeoDataset.SpatialReference

        Me.UnitsLabel.Text = App.NativeMethods.SayMapUnitsLng(pSpatRef)

        CheckWizOption6()

    End Sub

    Private Sub cmdResultShape_Click(sender As Object, e As EventArgs) Handles cmdResultShape.Click
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(gnMsg13, MsgBoxStyle.OkOnly, gnMsg14)
            Exit Sub
        End If

        Dim sLayer As String = gnMsg15

        ' A cancelled or failed save dialog clears the output text, which disables Next in
        ' CheckWizOption6.
        If (App.AppContext.GetSaveDataFileName(sLayer, pResult, Me) = True) Then
            Me.txtResult.Text = pResult.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        Call CheckWizOption6()
    End Sub

    ''' <summary>
    ''' Next requires both a selected layer and non-empty output text. That text is only ever set
    ''' from pResult.fullName.
    ''' </summary>
    Private Sub CheckWizOption6()
        Dim sResult As String = String.Empty

        If Me.cmbLay.SelectedIndex < 0 Then
            PageWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If (Me.txtResult.Text = String.Empty) Then
            PageWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        PageWizard.CurrentPage.NextEnabled = True
    End Sub

#End Region

End Class
End Namespace
