' A two-page wizard that takes a polyline layer from the current map, an output feature class and
' a tolerance, then builds a generalized copy of the layer's features. The constructor fills the
' layer list. Page one allows Next only once both a layer and an output dataset are chosen, and
' page two allows Finish only for a non-zero tolerance. On finish, an existing output class is
' deleted first when replacement was chosen, then FeatureClassBuilder.GeneralizeTb runs on the
' input class. The outcome is shown in a ResultLogoForm placed over the wizard. OutputIFC is
' filled by the output dialog and read again at finish.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports JalneVik.modGlobals
Imports App


Namespace JalneVik
Public Class GeneralizeWizard


#Region "Class level declarations"

    ''' <summary>
    ''' Set only by AppContext.GetDataset in cmdResultShape_Click. Next cannot be reached until that
    ''' call has succeeded, so FinishClick always reads a dataset the user picked.
    ''' </summary>
    Dim OutputIFC As AppContext.DatasetNameInfo
    Dim InputIFC As AppContext.DatasetNameInfo

#End Region

#Region "Form initialization"

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim pLayers As New Collection

        ' The new Collection is replaced here. A Nothing result and an empty one both lead to the
        ' same message and close, and the Nothing case exits before Count is read.
        pLayers = LayerLookup.GetLayerNames("Polyline")

        If pLayers Is Nothing Then
            MsgBox("There are no suitable layers in the current map.", MsgBoxStyle.OkOnly, "Generalize features")
            Me.Close()
            Exit Sub
        End If

        If pLayers.Count = 0 Then
            MsgBox("There are no suitable layers in the current map.", MsgBoxStyle.OkOnly, "Generalize features")
            Me.Close()
        Else
            ' A VB Collection is 1-based, so the loop runs from 1 to Count.
            For i = 1 To pLayers.Count
                cmbLay.Items.Add(pLayers(i))
            Next
            PageOne.HelpText = "Select the input layer and specify the output feature class."
            ' Page two starts with the same help text as page one. DoControlsEnabling_WizardPage2
            ' later copies it back into the description label.
            PageTwo.HelpText = PageOne.HelpText
        End If
    End Sub

#End Region

#Region "Form event handling"

    Private Sub GeneralizeWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, "GalmeMex.chm>Generalize")
        End Select
    End Sub

    Private Sub Wizard1_OnHelpClick() Handles MainWizard.HelpClick
        Call HelpNative.ShowHelp(Me.Handle.ToInt32, "GalmeMex.chm>Generalize")
    End Sub

    Private Sub Wizard1_OnCancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult

        response = MsgBox(m_Language.GetString("msg_4"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, m_Language.GetString("msg_3"))

        ' The wizard closes only on Yes, and No leaves all entered values in place.
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is re-evaluated for page two on arrival, so a tolerance already in the box counts
        ' without waiting for a TextChanged event.
        If sender Is PageTwo Then
            Call DoControlsEnabling_WizardPage2()
        End If
    End Sub


    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pApp As IApplication

        pApp = AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Try
            Dim frmCaption As String = Me.Text
            Dim InputName As String = cmbLay.Text
            Dim OutputName As String = OutputIFC.fullName
            ' When replacement was chosen and the old class cannot be deleted, the error is shown
            ' in red and the output box is cleared. The wizard then stays open without running.
            If OutputIFC.classReplace = True Then
                If AppContext.DeleteExistingFeatureClass(OutputIFC.locationPath, _
                            OutputIFC.baseName, OutputIFC.locationCategory) = False Then

                    MainWizard.labDescription.Text = m_Language.GetString("msg_13") & OutputIFC.fullName & m_Language.GetString("msg_14")
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If


            Dim resultForm As ResultLogoForm
            Dim TextFC As String
            Dim tol1 As Double

            tol1 = CDbl(ToleranceBox.Text)

            TextFC = String.Empty

            resultForm = New ResultLogoForm

            resultForm.Text = frmCaption

            Dim IPoutFC As IFeatureClass = Nothing
            Dim pLayer As IFeatureLayer = LayerLookup.GetFeatureLayerByName(InputName)
            Dim pFC As IFeatureClass = pLayer.FeatureClass
            DialogHelper.getXValue("DisplayMsg", frmCaption, True)
            ' The input feature class, the output full name and the parsed tolerance go to
            ' GeneralizeTb. A Nothing return is treated as failure.
            IPoutFC = FeatureClassBuilder.GeneralizeTb(pFC, OutputName, tol1, "Generalize")

            If Not IPoutFC Is Nothing Then
                ' The focus map is passed along with the new class before success is reported.
                LayerLookup.WaitForGeoProcessFinished(IPoutFC, pMap)
                resultForm.ResultLabel.Text = "Features successfully generalized!"
                DialogHelper.getXValue("FuncParameters", frmCaption, True)
                DialogHelper.getXValue("FPstrResultTxt", "", False)
            Else
                If TextFC = String.Empty Then
                    resultForm.ResultLabel.Text = "Failed to generalize features."
                Else
                    resultForm.ResultLabel.Text = TextFC
                End If

                DialogHelper.getXValue("FPstrResultLbl", frmCaption, True)
                DialogHelper.getXValue("FPstrResultTxt", "", False)
            End If

            ' Manual positioning makes Left and Top take effect, so the result form opens at the
            ' wizard's top-left corner. ShowDialog blocks until it is closed, and only then is it
            ' disposed and the wizard closed.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Owner
            resultForm.ShowDialog()
            resultForm.Dispose()
            Me.Close()
            MyBase.Finalize()
        Catch ex As Exception
            DialogHelper.getXValue("FPstrResultTxt", "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

#End Region

#Region "Leave wizard page 1 controls"


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' The layer is looked up by its displayed name, and the units label comes from its feature
        ' class's spatial reference.
        Dim pFLayer As IFeatureLayer = LayerLookup.GetFeatureLayerByName(cmbLay.Text)
        Dim pFC As IFeatureClass = pFLayer.FeatureClass
        Dim pGDS As IGeoDataset
        pGDS = CType(pFC, ESRI.ArcGIS.Geodatabase.IGeoDataset)

        Dim pSR2 As ISpatialReference2
        pSR2 = pGDS.SpatialReference
        UnitsLabelControl.Text = NativeMethods.GetUnits(pSR2)

        ' The output controls become visible only after the first layer selection.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Call DoControlsEnabling_WizardPage1()

    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'Purpose:   Choose a output shapefile name

        Dim InputName As String

        ' A layer must be chosen before an output can be picked.
        If cmbLay.SelectedIndex < 0 Then

            MsgBox(m_Language.GetString("msg_25"), MsgBoxStyle.OkOnly, m_Language.GetString("msg_27"))
            Exit Sub

        End If

        InputName = m_Language.GetString("msg_23")
        ' A false return, as when the dialog is left without a choice, clears the box. That keeps
        ' Next disabled.
        If AppContext.GetDataset(InputName, OutputIFC, Me) Then
            txtResult.Text = OutputIFC.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call DoControlsEnabling_WizardPage1()

    End Sub

#End Region

    Private Sub DoControlsEnabling_WizardPage1()

        ' Next needs both a selected layer and a non-empty output path.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If

    End Sub

#Region "Leave wizard page 2 controls"


    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceBox.KeyPress

        ' Setting Handled to True drops the keystroke, so the box only receives characters the
        ' helper lets through.
        e.Handled = NativeMethods.TextBox_OnlyFloatValues(CType(sender, TextBox), e.KeyChar, False)

    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToleranceBox.TextChanged

        Call DoControlsEnabling_WizardPage2()

    End Sub

    Private Sub DoControlsEnabling_WizardPage2()

        ' Finish stays disabled for an empty, unreadable or zero tolerance, so the CDbl in FinishClick only
        ' sees a non-zero value.
        Dim tolValue As Double
        If ToleranceBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
        ElseIf Not Double.TryParse(ToleranceBox.Text, tolValue) OrElse tolValue = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
        Else
            ' The help text and normal colour are restored here, replacing the red error left by a
            ' failed delete of an existing class.
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = SystemColors.ControlText
            MainWizard.CurrentPage.FinishEnabled = True
        End If

    End Sub

#End Region


End Class
End Namespace
