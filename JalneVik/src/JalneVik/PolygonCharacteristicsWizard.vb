' A wizard form that works out polygon shape characteristics for a feature layer the user picks,
' either on the input feature class itself or into a new feature class chosen in a save dialog.
' The constructor fills the layer combo box, and the option buttons and layer selection show or
' hide the output controls. Each of those events calls Wizard_EnableNext, which decides whether
' Finish is enabled. Finish checks the output target, the input path and the feature count, runs
' one of two PolygonGeneralizer calls, writes start and end log lines, and shows a result form
' before closing. pGWCat carries the output dataset chosen in cmdResultShape_Click through to
' Finish.
Imports System.Drawing
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports ETGWCommonApp
Imports ETGWCommonApp.General
Imports ETGWCommonApp.CommonFeatClassFunc
Imports App

Namespace JalneVik
Public Class PolygonCharacteristicsWizard
    ''' <summary>
    ''' Output dataset description filled by the save dialog in cmdResultShape_Click; Finish reads
    ''' its fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private pGWCat As AppContext.DatasetNameInfo

    Public Sub New()
        ' Lets pending window messages run before the designer builds the controls.
        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Collection
        ' The returned Collection is 1-based, which is why the loop below runs from 1 to Count.
        colLayers = LayerLookup.GetLayerCollection(ResourceLoader.GetString(9171))
        Dim iCount As Integer

        ' A missing collection and an empty one show the same message and close the form; only the
        ' Nothing case leaves the constructor early.
        If colLayers Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            Dim iRet As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Close()
        Else
            iCount = colLayers.Count
            For i = 1 To iCount
                cmbLay.Items.Add(colLayers(i))
            Next
            ' Help text is set only when at least one layer was found.
            MainPage.HelpText = ResourceLoader.GetString(286168)
        End If
    End Sub

    Private Sub PolygonCharacteristicsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only F1 opens the HTML help; every other key is ignored.
        If e.KeyCode <> Keys.F1 Then Exit Sub
        HelpNative.ShowHTMLHelp(Me.Handle.ToInt32, GWCommonClass.cCommDeclare.gstrHcEtGeoWizardsHTMLPath)
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHTMLHelp(Me.Handle.ToInt32, GWCommonClass.cCommDeclare.gstrHcEtGeoWizardsHTMLPath)
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim iDia As MsgBoxResult
        ' The wizard closes only when the user answers Yes; No leaves all entries as they are.
        iDia = MsgBox(GeneralStrLng.GWModuleText(5), MsgBoxStyle.YesNo + MsgBoxStyle.Question, GeneralStrLng.GWModuleText(6))
        If iDia = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub WizardPage1_FinishClicked(ByVal Page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim sSWindowCaption As String
        Dim sInputLayerName As String
        Dim sSaveFeatureClass As String
        Dim utilApp As ESRI.ArcGIS.Framework.IApplication
        utilApp = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(utilApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pDocument.FocusMap
        Dim pResultFeatClass As IFeatureClass
        Dim bAsLines, bCaldepth, bcalfractal As Boolean

        Try
            sSWindowCaption = Me.Text 'Get formname for statusbarprogressor
            sInputLayerName = cmbLay.Text
            ' SameOptionButton selects the in-place run on the input feature class; otherwise a
            ' new output class is written.
            If SameOptionButton.Checked = True Then bCaldepth = True Else bCaldepth = False
            sSaveFeatureClass = pGWCat.fullName

            If bCaldepth = False Then
                ' When writing a new class with classReplace set, the target must already exist.
                ' If it does not, a red message is shown, txtResult is cleared, and
                ' Wizard_EnableNext then disables Finish because the result text is empty.
                If pGWCat.classReplace Then
                    If AppContext.File_GDB_Class_Exist(pGWCat.locationPath, pGWCat.baseName, _
                        pGWCat.locationCategory) Then
                        'nothing
                    Else
                        MainWizard.labDescription.Text = GeneralStrLng.GWModuleText(31) & pGWCat.fullName & GeneralStrLng.GWModuleText(32)
                        MainWizard.labDescription.ForeColor = Color.Red
                        txtResult.Text = ""
                        Call Wizard_EnableNext()
                        Exit Sub
                    End If
                End If
            End If

            Dim sOutPath = String.Empty

            Dim statusbarform As New ResultLogoForm
            statusbarform.Text = sSWindowCaption

            pResultFeatClass = Nothing

            ' The layer is found by the combo box text, so it must match a layer name exactly.
            Dim clayer As IFeatureLayer = LayerLookup.Pick_Featurelayer_from_Combobox(sInputLayerName)
            Dim pInputFeatClass As IFeatureClass = clayer.FeatureClass

            ' If PathFeatureclass fails, whatever text it left in sOutPath is shown on the result
            ' form, placed 20 pixels up and left of the wizard, and the wizard then closes without
            ' computing.
            If KeyTable.PathFeatureclass(pInputFeatClass, sOutPath, Nothing) Then
            Else
                statusbarform.ResultLabel.Text = sOutPath
                statusbarform.StartPosition = FormStartPosition.Manual
                statusbarform.Left = Me.Left - 20
                statusbarform.Top = Me.Top - 20
                statusbarform.Owner = Me.Owner
                statusbarform.ShowDialog()
                statusbarform.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Writes the start entry of the log; the returned value is not used.
            If DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(10), sSWindowCaption, True) Then
            End If

            ' The feature count goes through LimitFeatureCount with 100 before FeatureIsBigEnough
            ' tests it. If the test fails, the user gets the reduce-features message, closing log
            ' lines are written and the wizard closes without a result form.
            If Not KeyTable.FeatureIsBigEnough(KeyTable.LimitFeatureCount(100, pInputFeatClass.FeatureCount(Nothing))) Then
                Call NativeMethods.Message_SetFeatReduce(sSWindowCaption)
                Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(54), sSWindowCaption, True)
                Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(55), "", False)
                statusbarform.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' The DepthCheckBox state is passed on as the depth argument of both calculation calls.
            bAsLines = DepthCheckBox.Checked

            ' Both calculation calls take this fractal flag and the fixed value 5 as their last
            ' argument.
            bcalfractal = FractionCheckBox.Checked

            If bCaldepth = True Then
                ' The in-place call returns only success or failure, so no layer is added to the
                ' map on this path.
                If PolygonGeneralizer.CalcFCGeometryPartitioned(pInputFeatClass, bAsLines, bcalfractal, 5) Then
                    statusbarform.ResultLabel.Text = GeneralStrLng.GWModuleText(349)
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(54), sSWindowCaption, True)
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(55), "", False)
                Else
                    ' On failure the label shows sOutPath if PathFeatureclass filled it, and a
                    ' generic message otherwise.
                    If sOutPath = String.Empty Then
                        statusbarform.ResultLabel.Text = GeneralStrLng.GWModuleText(203)
                    Else
                        statusbarform.ResultLabel.Text = sOutPath
                    End If

                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(21), sSWindowCaption, True)
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(55), "", False)

                End If
            Else
                ' Returns the new feature class, or Nothing on failure; a non-null result is added
                ' to the focus map through Create_Simple_Result.
                Dim pFeatClass As IFeatureClass = PolygonGeneralizer.CalcFCGeometryPartitionedReturnOutput(pInputFeatClass, sSaveFeatureClass, bAsLines, bcalfractal, 5)
                If Not pFeatClass Is Nothing Then
                    Call LayerLookup.Create_Simple_Result(pFeatClass, pMap)

                    statusbarform.ResultLabel.Text = GeneralStrLng.GWModuleText(349)
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(54), sSWindowCaption, True)
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(55), "", False)

                Else
                    If sOutPath = String.Empty Then
                        statusbarform.ResultLabel.Text = GeneralStrLng.GWModuleText(203)
                    Else
                        statusbarform.ResultLabel.Text = sOutPath
                    End If
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(21), sSWindowCaption, True)
                    Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(55), "", False)
                End If
            End If

            ' The final result form sits exactly at the wizard's top-left corner, and the wizard
            ' closes after the dialog is dismissed.
            statusbarform.StartPosition = FormStartPosition.Manual
            statusbarform.Left = Me.Left
            statusbarform.Top = Me.Top
            statusbarform.Owner = Me.Owner
            statusbarform.ShowDialog()
            statusbarform.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception writes only the closing log line and shows its message; the wizard
            ' stays open so the user can change the settings and finish again.
            Call DialogHelper.WriteTextLogFileAppend(GeneralStrLng.GWModuleText(55), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim col As New Collection
        ' Choosing a layer reveals the option group and syncs the output controls with the current
        ' option button.
        OptionGroup.Visible = True
        Me.labS2.Visible = Not SameOptionButton.Checked
        Me.txtResult.Visible = Not SameOptionButton.Checked
        Me.cmdResultShape.Visible = Not SameOptionButton.Checked
        Call Wizard_EnableNext()
    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The save dialog opens only after a layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            Dim iret As MsgBoxResult = MsgBox(GeneralStrLng.GWModuleText(97), , GeneralStrLng.ETGeoWizards)
            Exit Sub
        End If

        Dim caption As String = GeneralStrLng.SaveFeatures
        ' If the dialog is cancelled, txtResult is cleared, which disables Finish in new-output
        ' mode.
        If AppContext.Show_SaveFileDialog_FeatureClass(caption, pGWCat, Me) Then
            txtResult.Text = pGWCat.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Call Wizard_EnableNext()
    End Sub

    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' When Validate_Text_NameField returns True, Handled is set and the typed character is
        ' dropped.
        e.Handled = NativeMethods.Validate_Text_NameField(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and, in new-output mode, txtResult is not
    ''' empty. Example: a layer is chosen, NewOptionButton is checked and txtResult is empty, so
    ''' Finish is disabled; picking a file fills the text and enables it.
    ''' </summary>
    Private Sub Wizard_EnableNext()
        Dim sResult As String = String.Empty

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Not SameOptionButton.Checked Then 'Check to calculate depth
            If Me.txtResult.Text = String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub opSame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SameOptionButton.Click
        ' In-place mode needs no output name, so the output label, text box and browse button are
        ' hidden.
        Me.labS2.Visible = False
        Me.txtResult.Visible = False
        Me.cmdResultShape.Visible = False
        Call Wizard_EnableNext()
    End Sub

    Private Sub opNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewOptionButton.CheckedChanged
        ' These controls are shown on every change of NewOptionButton, whether it became checked
        ' or unchecked.
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Call Wizard_EnableNext()
    End Sub

End Class
End Namespace
