' Builds a wizard form where the user picks a layer from the names returned by
' LayerLookup.getPolyLayColl and an output location, then creates a feature class from that layer
' through LineRasterizer.createFC and adds it to the focus map. The constructor fills the layer
' combo box, or shows a message and closes if no names come back. Choosing a layer or an output
' target both call AggiornaUbicazioneRCT, so Finish is enabled only when both are set. Finish
' writes several INI keys through DialogHelper.setINIFileString and shows a ResultLogoForm over
' the wizard before closing it.
#Region "Imports statements"
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App
#End Region

Namespace JalneVik
Public Class PolygonToMaxInscribedWizard
    ''' <summary>
    ''' Filled by App.AppContext.eFormA in cmdResultShape_Click. Finish reads its fullName,
    ''' classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private paramResult As App.AppContext.DatasetNameInfo
    Private paramSource As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()
        ' Processes pending window messages before InitializeComponent builds the controls.
        System.Windows.Forms.Application.DoEvents()

        'La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()

        Dim i As Integer
        Dim layerNames As New Collection
        ' The new Collection is replaced by the returned one. Both a Nothing result and an empty
        ' one show the same message and then close the form.
        layerNames = LayerLookup.getPolyLayColl(layerFilter)
        If layerNames Is Nothing Then
            Dim Msg As MsgBoxResult = MsgBox(ermNoPolyLayers, , erm1NoPolyLayers_t)
            Me.Close()
        Else
            If layerNames.Count = 0 Then
                MsgBox(ermNoPolyLayers, , erm1NoPolyLayers_t)
                Me.Close()
            Else
                ' A VB Collection is indexed from 1, so the loop runs from 1 to Count inclusive.
                For i = 1 To layerNames.Count
                    cmbLay.Items.Add(layerNames.Item(i))
                Next
                Me.PageWizard.HelpTitle = ttlPolyToMaxCircle
                Me.FirstPage.HelpText = "hlpPolyCent"
            End If
        End If
    End Sub

    Private Sub ESRI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                HelpNative.ShowHelp(Me.Handle.ToInt32, hlpPolyToMaxCircle)
        End Select
    End Sub

    Private Sub PageWizard_HelpClick() Handles PageWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, hlpPolyToMaxCircle)
    End Sub

    Private Sub PageWizard_CancelClick() Handles PageWizard.CancelClick
        Dim Msg As MsgBoxResult = MsgBox(ermEndWizard, MsgBoxStyle.YesNo + MsgBoxStyle.Question, erm15EndWizard_t)
        ' Only Yes closes the form. No leaves the wizard open with its selections unchanged.
        If Msg = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub PageWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles PageWizard.OnMoveNext

    End Sub

    Private Sub PageWizard_FinishClick() Handles PageWizard.FinishClick
        Dim iApp As IApplication = App.AppContext.MxApplication
        Dim pMxDoc As IMxDocument = iApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Try
            Dim ET10 As String = Me.Text
            Dim inputLayerName As String = cmbLay.Text
            Dim outputName As String = paramResult.fullName
            Dim tempShapeFolderExist As Boolean
            Dim Kind As String

            ' When classReplace is set, the target is checked with ExistShapeFile. If it returns
            ' False, the path is shown in red and txtResult is cleared. AggiornaUbicazioneRCT then
            ' turns Finish off until a new output is chosen.
            If paramResult.classReplace = True Then
                If App.AppContext.ExistShapeFile(paramResult.locationPath, paramResult.baseName, paramResult.locationCategory) = False Then
                    PageWizard.labDescription.Text = ermFolderNotExists & paramResult.fullName & erm2FolderNotExists
                    PageWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    AggiornaUbicazioneRCT()
                    Exit Sub
                End If
            End If
            Dim errorMessage As String = String.Empty
            Dim resultForm As New ResultLogoForm
            resultForm.Text = ET10
            Dim stmp001 As String = "GeoWizShowFeatureCountMsg"
            Dim stmp002 As Boolean = True
            ' Writes the GeoWizShowFeatureCountMsg key with the form title. The returned flag is
            ' stored in tempShapeFolderExist and is overwritten by later calls.
            tempShapeFolderExist = DialogHelper.setINIFileString(stmp001, ET10, stmp002)

            Dim outFC As IFeatureClass = Nothing

            Dim pPolygonLayer As IFeatureLayer = LayerLookup.getLayerByName(inputLayerName)
            Dim pPolygonFC As IFeatureClass = pPolygonLayer.FeatureClass
            ' Receives the input feature class, the output name, the form title and
            ' defPointFCName. A Nothing result takes the error branch below.
            outFC = LineRasterizer.createFC(pPolygonFC, outputName, ET10, defPointFCName)
            If outFC Is Nothing = False Then
                LayerLookup.addShapeToMap(outFC, pMap)
                resultForm.ResultLabel.Text = erm4CentsClass
                stmp001 = "GeoWizFinalMsg"
                stmp002 = True
                tempShapeFolderExist = DialogHelper.setINIFileString(stmp001, ET10, stmp002)
                ' LastExecutionReport is reset to an empty string on success, on failure and in
                ' the Catch block.
                stmp001 = "LastExecutionReport"
                Kind = ""
                stmp002 = False
                tempShapeFolderExist = DialogHelper.setINIFileString(stmp001, Kind, stmp002)

            Else
                ' Falls back to the generic erm5CreateClassError text when errorMessage holds
                ' nothing.
                If errorMessage = String.Empty Then
                    resultForm.ResultLabel.Text = erm5CreateClassError
                Else
                    resultForm.ResultLabel.Text = errorMessage
                End If
                stmp001 = "GeoWizCreateClassError"
                stmp002 = True
                DialogHelper.setINIFileString(stmp001, ET10, stmp002)
                stmp001 = "LastExecutionReport"
                Kind = ""
                stmp002 = False
                tempShapeFolderExist = DialogHelper.setINIFileString(stmp001, Kind, stmp002)
            End If

            ' With a manual start position, the result form opens at the wizard's top-left corner
            ' and shares the wizard's owner. ShowDialog blocks until the user closes it, and only
            ' then is the wizard closed.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            resultForm.ShowDialog()
            resultForm.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On an exception the report key is cleared and the message is shown under the
            ' wizard's title. The wizard stays open.
            DialogHelper.setINIFileString("LastExecutionReport", "", False)
            MsgBox(ex.Message, , Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        '********************************************************
        'Funzione: AGGIORNA IL CONTENUTO DELLA CASELLA RCT
        '********************************************************
        labS1.Visible = True : txtResult.Visible = True : cmdResultShape.Visible = True
        ' Looks the layer up by the combo text and reads its spatial reference through the
        ' IGeoDataset view of its feature class. Finish state is then refreshed.
        Dim pPolygonLayer As IFeatureLayer = LayerLookup.getLayerByName(cmbLay.Text)
        Dim pPolygonFC As IFeatureClass = pPolygonLayer.FeatureClass
        Dim pPolygonDS As IGeoDataset = pPolygonFC
        Dim spRefPolygon As ISpatialReference2 = pPolygonDS.SpatialReference
        AggiornaUbicazioneRCT()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        '********************************************************
        'Funzione: APRE LA FINESTRA DEI FEATURE IN OUTPUT
        '********************************************************
        If cmbLay.SelectedIndex < 0 Then
            Dim Msg As MsgBoxResult = MsgBox(erm13SelectLayer, , erm10SelectLayer_t)
            Exit Sub
        End If
        Dim dialogTitle As String = erm20ResultShape
        ' When eFormA returns True, paramResult's fullName is shown. Otherwise the box is cleared,
        ' which keeps Finish disabled.
        If App.AppContext.eFormA(dialogTitle, paramResult, Me) Then
            txtResult.Text = paramResult.fullName
        Else
            txtResult.Text = String.Empty
        End If
        AggiornaUbicazioneRCT()
    End Sub

    Private Sub AggiornaUbicazioneRCT()
        '********************************************************
        'Funzione: AGGIORNA IL CONTENUTO DELLA CASELLA TESTO DELLA FENESTRA DEI FEATURE IN OUTPUT
        '********************************************************
        Dim strTmp As String = String.Empty
        ' Finish is enabled only when both inputs are set. For example, with a layer selected but
        ' txtResult empty, the second check sets Finish to False and exits.
        If cmbLay.SelectedIndex < 0 Then PageWizard.CurrentPage.FinishEnabled = False : Exit Sub
        If txtResult.Text = String.Empty Then PageWizard.CurrentPage.FinishEnabled = False : Exit Sub

        PageWizard.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
