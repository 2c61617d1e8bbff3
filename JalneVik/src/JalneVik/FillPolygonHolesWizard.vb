' A wizard form that takes a layer from the focused map, an output dataset name and a tolerance,
' then runs a hole-filling step on the layer's features and adds the output to the map. The layer
' combo is filled once in the constructor. Picking a layer shows the output controls. Picking an
' output name fills pFCName, which the Finish handler later reads. TestPage2 keeps Next disabled
' until both choices exist, and Finish is enabled only after the user moves past the tolerance
' page. Finish validates the input, runs the processing, shows a result form and closes the
' wizard.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports App

Namespace JalneVik

Public Class FillPolygonHolesWizard

    ''' <summary>
    ''' Output dataset description written by GetFullClassNameFromUser in cmdResultShape_Click.
    ''' Finish reads its full name, replace flag and location, so Finish relies on the user having
    ''' picked an output through that button.
    ''' </summary>
    Dim pFCName As AppContext.DatasetNameInfo
    Dim pInFCName As AppContext.DatasetNameInfo

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim colLayers As New Collection
        ' The layer list is filtered by a type string from resources. A Nothing result and an
        ' empty result are handled the same way: a message is shown and the form closes.
        colLayers = LayerLookup.GetLayerNamesByType(ResourceLoader.GetString(9171))
        If colLayers Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' The Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next
        ' Both pages show the same help text.
        SelectPage.HelpText = ResourceLoader.GetString(282875)
        TolerancePage.HelpText = SelectPage.HelpText
    End Sub

    Private Sub FillPolygonHolesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(282834))
        End Select
    End Sub

    Private Sub FillPolygonHolesWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(282834))
    End Sub

    Private Sub FillPolygonHolesWizard_CancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult
        ' Answering No leaves the wizard open with its current state.
        response = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.GetString(203440))
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub FillPolygonHolesWizard_OnMoveNext(ByVal prevPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' The event passes the page being left. Only leaving TolerancePage enables Finish.
        If prevPage Is TolerancePage Then
            Call ClickThePage2()
        End If
    End Sub

    Private Sub FillPolygonHolesWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApplication As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As IMxDocument = CType(pApplication.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim Tolerance As Double
        Dim frmResultGeodataset As ResultLogoForm
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pCfLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFClass2 As IFeatureClass
        Dim InpFname As String
        Dim Result As String
        Dim ErrTxt As String
        Dim outputName As String

        Try
            InpFname = Me.Text
            Result = cmbLay.Text

            outputName = pFCName.fullName
            ' When the replace flag is set, the target must already exist. If it does not, the
            ' description turns red, the output name is cleared and the wizard stays open.
            If pFCName.classReplace Then
                If Not AppContext.DatasetExists(pFCName.locationPath, pFCName.baseName, pFCName.locationCategory) Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & pFCName.fullName & ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Tolerance = Convert.ToDouble(ToleranceTextBox.Text)
            ErrTxt = String.Empty

            'Get result geodataset
            frmResultGeodataset = New ResultLogoForm
            frmResultGeodataset.Text = InpFname
            pFClass2 = Nothing

            pCfLayer = LayerLookup.GetLayer(Result)
            'Check input geodataset
            pFClass = pCfLayer.FeatureClass

            ' If the input class fails the check, the result form shows ErrTxt, placed 20 pixels
            ' up and left of the wizard. The wizard then closes without processing.
            If Not KeyTable.CheckGeodataset(pFClass, ErrTxt, Nothing) Then
                frmResultGeodataset.ResultLabel.Text = ErrTxt
                frmResultGeodataset.StartPosition = FormStartPosition.Manual
                frmResultGeodataset.Left = Me.Left - 20
                frmResultGeodataset.Top = Me.Top - 20
                frmResultGeodataset.Owner = Me.Owner
                frmResultGeodataset.ShowDialog()
                frmResultGeodataset.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            DialogHelper.SetMessages("Dit process kan even duren...", InpFname, True)

            ' The load is computed from 100 and the input feature count. If the limit check fails,
            ' the progress dialog is destroyed and the wizard closes before any output is written.
            If Not KeyTable.CheckEvaluationLimit(KeyTable.CalculateLoad(100, pFClass.FeatureCount(Nothing))) Then
                ' programma onmiddellijk uitschakelen
                NativeMethods.DestroyDialog(InpFname)
                DialogHelper.SetMessages(ResourceLoader.GetString(54127), InpFname, True)
                DialogHelper.SetMessages(ResourceLoader.GetString(54036), "", False)
                frmResultGeodataset.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Holes up to Tolerance in area are filled into outputName; Nothing means failure.
            pFClass2 = PolygonGeneralizer.FillHolesByMaxSurface(pFClass, outputName, "SHAPE", Tolerance, ResourceLoader.GetString(58913), ResourceLoader.GetString(58974))
            If Not pFClass2 Is Nothing Then
                LayerLookup.AddFeatureClassToMap(pFClass2, pMap)
                frmResultGeodataset.ResultLabel.Text = "Finished: code as shape file."
                DialogHelper.SetMessages(ResourceLoader.GetString(54127), InpFname, True)
                DialogHelper.SetMessages(ResourceLoader.GetString(54036), "", False)
            Else
                ' ErrTxt was reset to empty before the geodataset check, so it holds text here
                ' only if that check left some. Otherwise a generic failure message is used.
                If ErrTxt = String.Empty Then
                    frmResultGeodataset.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    frmResultGeodataset.ResultLabel.Text = ErrTxt
                End If
                DialogHelper.SetMessages(ResourceLoader.GetString(54021), InpFname, True)
                DialogHelper.SetMessages(ResourceLoader.GetString(54036), "", False)
            End If

            ' The result form opens modally at the wizard's own position and is owned by the
            ' wizard's owner. It is disposed once closed.
            frmResultGeodataset.StartPosition = FormStartPosition.Manual
            frmResultGeodataset.Left = Me.Left
            frmResultGeodataset.Top = Me.Top
            frmResultGeodataset.Owner = Me.Owner
            Dim aRes As System.Windows.Forms.DialogResult = frmResultGeodataset.ShowDialog()
            frmResultGeodataset.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception, such as a bad tolerance or a failed layer lookup, clears the progress
            ' message and shows the exception text. The wizard stays open so the user can retry.
            DialogHelper.SetMessages(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a layer reveals the output controls, shows the units of the layer's spatial
    ''' reference and re-checks whether Next may be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pFCClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDs As IGeoDataset
        Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference2

        pFeatLayer = LayerLookup.GetLayer(cmbLay.Text)
        pFCClass = pFeatLayer.FeatureClass
        ' Assigning the feature class to an IGeoDataset variable casts it to that interface, which
        ' gives access to its spatial reference.
        pGeoDs = pFCClass
        pSpRef = pGeoDs.SpatialReference

        UnitsLabel.Text = NativeMethods.Way2Units(pSpRef)
        Call TestPage2()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output can only be chosen after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.GetString(205145), , ResourceLoader.GetString(148))
            Exit Sub
        End If
        If AppContext.GetFullClassNameFromUser(ResourceLoader.GetString(203880), pFCName, Me) Then
            txtResult.Text = pFCName.fullName
        Else
            ' Cancelling the name picker clears the output text, so TestPage2 then disables Next.
            txtResult.Text = String.Empty
        End If
        Call TestPage2()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present. Either check
    ''' failing disables it on the current page.
    ''' </summary>
    Private Sub TestPage2()
        Dim myErrString As String = String.Empty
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

    Private Sub txtWaarde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        ' Setting Handled to True stops the key from reaching the text box. The helper decides
        ' which characters are blocked.
        e.Handled = NativeMethods.IsNumericKeyPressed(CType(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    Private Sub ClickThePage2()
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub txtWaarde_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToleranceTextBox.TextChanged
    End Sub
End Class
End Namespace
