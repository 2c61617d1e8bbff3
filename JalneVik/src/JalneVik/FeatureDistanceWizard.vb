' A two-page wizard form where the user picks a map layer and an output feature class, then enters
' a search distance, and Finish runs BufferBuilder.SearchFeaturesInDistanceBuffer on the layer's
' feature class. If that call returns a class, the result is added to the focus map and a result
' form reports the outcome. Choosing a layer or an output name calls ControlStep1, which gates
' Next. Edits to the distance call ControlStep2, which gates Finish. The resClsF field links the
' steps: cmdResultShape_Click fills it, and MainWizard_FinishClick reads its name, replace flag
' and location.
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Windows.Forms
Imports App

Namespace JalneVik
Public Class FeatureDistanceWizard

    ''' <summary>
    ''' Holds the output class choice made through AppContext.FormClassEsRea. Its fullName is
    ''' mirrored in txtResult, so a non-empty txtResult is what lets the wizard reach the point
    ''' where this field is read at Finish.
    ''' </summary>
    Private resClsF As AppContext.DatasetNameInfo
    Private srcClsF As AppContext.DatasetNameInfo

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Collection
        ' The empty Collection created above is replaced by this lookup result. The lookup can
        ' return Nothing or an empty collection, and both cases are handled alike below.
        colLayers = LayerLookup.GetLayerNames(ResourceLoader.GetString(111004))
        ' With no layers to offer, the user is told so and the form closes before the combo is
        ' filled.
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
        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next
        Me.ResultPage.HelpText = ResourceLoader.GetString(49018)
        ' Both pages show the same help text.
        Me.TolerancePage.HelpText = Me.ResultPage.HelpText
    End Sub

#Region "Eventafhandeling wizard"
    Private Sub FeatureDistanceWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1 : HelpNative.GetHelp(Me.Handle.ToInt32, ResourceLoader.GetString(211790))
        End Select
    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.GetHelp(Me.Handle.ToInt32, ResourceLoader.GetString(211790))
    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim intText As MsgBoxResult
        ' Cancel closes the wizard only after the user confirms with Yes. Any other answer leaves
        ' it open as it was.
        intText = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
    ResourceLoader.GetString(203440))
        If intText = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub MainWizard_OnMoveNext(ByVal objPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish state is re-checked whenever the wizard moves on with TolerancePage as the page
        ' argument.
        If objPage Is TolerancePage Then
            Call ControlStep2()

        End If
    End Sub
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim searchDistance As Double
        Dim layers As String
        Dim Description As String
        Dim outputName As String
        Dim fm As ResultLogoForm
        Dim lyrFeatureLayer As IFeatureLayer
        Dim inputFC As IFeatureClass

        Try

            'Ophalen gegevens uit formulier

            Description = Me.Text

            layers = Me.cmbLay.Text
            outputName = Me.resClsF.fullName
            ' When the chosen output is to replace an existing class, that class must be removed
            ' before the search writes its result. If removal fails, a red message is shown and
            ' txtResult is cleared, so a new output must be picked. The search does not run.
            If Me.resClsF.classReplace Then
                If Not AppContext.RemoveExistingClass(Me.resClsF.locationPath, Me.resClsF.baseName, Me.resClsF.locationCategory) Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & Me.resClsF.fullName & ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' ControlStep2 has already required text that Double.TryParse accepts and that is not
            ' zero. A conversion failure here would still land in the Catch block.
            searchDistance = Convert.ToDouble(Me.SearchTolBox.Text)

            Dim RemMessage As String
            RemMessage = String.Empty

            fm = New ResultLogoForm


            fm.Text = Description


            Dim resultFC As IFeatureClass
            resultFC = Nothing
            Dim RemFeat As Boolean

            lyrFeatureLayer = LayerLookup.GetSourceLayerForLayerCombo(layers)
            inputFC = lyrFeatureLayer.FeatureClass
            ' Each path through this method ends with a "Remarks" call with False, including the
            ' Catch block, after one or more calls with True.
            DialogHelper.MsgAltFormFieldValues(ResourceLoader.GetString(155480), Description, True)
            resultFC = BufferBuilder.SearchFeaturesInDistanceBuffer(inputFC, outputName, searchDistance)
            ' A Nothing result takes the failure branch, which shows the generic message when
            ' RemMessage is empty.
            If resultFC IsNot Nothing Then

                Call LayerLookup.AddFeatureClassToMap(resultFC, pMap)
                fm.ResultLabel.Text = ResourceLoader.GetString(137087)
                RemFeat = DialogHelper.MsgAltFormFieldValues(ResourceLoader.GetString(54127), Description, True)
                RemFeat = DialogHelper.MsgAltFormFieldValues("Remarks", "", False)

            Else

                If RemMessage = String.Empty Then
                    fm.ResultLabel.Text = (ResourceLoader.GetString(203690))

                Else
                    fm.ResultLabel.Text = RemMessage
                End If

                RemFeat = DialogHelper.MsgAltFormFieldValues(ResourceLoader.GetString(54021), Description, True)
                RemFeat = DialogHelper.MsgAltFormFieldValues("Remarks", "", False)

            End If

            ' The result form opens over the wizard's position with the same owner. The wizard
            ' closes only after that modal dialog is dismissed.
            fm.StartPosition = FormStartPosition.Manual
            fm.Left = Me.Left
            fm.Top = Me.Top
            fm.Owner = Me.Owner
            fm.ShowDialog()
            Me.Close()
            Me.Finalize()


        Catch ex As Exception
            ' On any error the closing "Remarks" call is still made, and the message is shown. The
            ' wizard stays open, so the user can retry.
            DialogHelper.MsgAltFormFieldValues("Remarks", "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.

        End Try
    End Sub
#End Region

#Region "Eventafhandeling"

#Region "Eventafhandeling Wizardpage1"
    ''' <summary>
    ''' Choosing a layer reveals the output controls. It also shows the name of the layer's spatial
    ''' reference as the unit hint for the distance.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim mFeatureClass As IFeatureClass
        Dim lyrFeatureLayerClass As IFeatureLayer
        Dim pGeoDS As IGeoDataset
        Dim pSpRef2 As ISpatialReference2
        lyrFeatureLayerClass = LayerLookup.GetSourceLayerForLayerCombo(cmbLay.Text)
        mFeatureClass = lyrFeatureLayerClass.FeatureClass
        ' Assigning the feature class to an IGeoDataset variable queries that COM interface, which
        ' is how its spatial reference is read.
        pGeoDS = mFeatureClass
        pSpRef2 = pGeoDS.SpatialReference

        Me.UnitsLabel.Text = NativeMethods.GetSpatialReferenceName(pSpRef2)

        Call ControlStep1()


    End Sub


#End Region

#Region "Eventafhandeling Wizardpage2 (rechtlijnig verloop)"

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' Create new feature class 

        If Me.cmbLay.SelectedIndex < 0 Then


            MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub

        End If


        Dim gotOutputName As Boolean

        ' The text FullClassName is needed to create featureclass.
        gotOutputName = AppContext.FormClassEsRea(ResourceLoader.GetString(203880), resClsF, Me)
        If gotOutputName = True Then
            ' Store FullClassName in TextBox.
            Me.txtResult.Text = Me.resClsF.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Call ControlStep1()

    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult is non-empty. For example, a
    ''' selected layer with an empty output box leaves Next off.
    ''' </summary>
    Private Sub ControlStep1()
        Dim strEnabledInsert As String = String.Empty
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub
    Private Sub txtTol1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtTb1 As TextBox = CType(sender, TextBox)
        ' NumberControl decides whether the typed key is suppressed, which limits what can reach
        ' the distance text.
        e.Handled = NativeMethods.NumberControl(txtTb1, e.KeyChar, False)
    End Sub
    Private Sub SearchTolBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
                SearchTolBox.KeyPress
        Dim txtTb1 As TextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.NumberControl(txtTb1, e.KeyChar, False)
    End Sub

#End Region

#End Region

#Region "Controle stap 2"
    Private Sub ControlStep2()

        If Me.cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub

        End If

        If SearchTolBox.Text = String.Empty Then

            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub

        End If

        Dim dblTol As Double
        ' For example, "abc", "0" or "0.0" disable Finish, while "25" or "-5" enable it, since
        ' only zero is rejected.
        If Not Double.TryParse(SearchTolBox.Text, dblTol) OrElse dblTol = 0 Then

            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else

            MainWizard.CurrentPage.FinishEnabled = True

        End If


    End Sub

    Private Sub txtTol1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ControlStep2()
    End Sub

    ''' <summary>
    ''' Every edit to the distance re-runs the Finish check.
    ''' </summary>
    Private Sub SearchTolBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchTolBox.TextChanged
        ControlStep2()
    End Sub

#End Region

End Class
End Namespace
