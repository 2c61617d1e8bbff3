Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports System.IO
Imports ESRI.ArcGIS.esriSystem

Namespace JalneVik
Public Class CreateCenterlinesWizard

    Private outputClass As App.AppContext.DatasetNameInfo
    Private fiStructure2 As App.AppContext.DatasetNameInfo

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the designer.
        InitializeComponent()
        Dim i As Integer
        Dim pLayers As New Collection
        ' Both a Nothing list and an empty list show the same message and close the form before
        ' any layer is listed.
        pLayers = App.LayerLookup.GetLayerList(App.ResourceLoader.GetString(9171))
        If pLayers Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If pLayers.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' Collection is 1-based, so items run from 1 to Count.
        For i = 1 To pLayers.Count
            cmbLay.Items.Add(pLayers(i))
        Next
        ResultPage.HelpText = App.ResourceLoader.GetString(278309)
        OptionsPage.HelpText = ResultPage.HelpText
    End Sub

    Private Sub CreateCenterlinesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                App.HelpNative.ShowWhatsThis(Me.Handle.ToInt32, "BD_App_Centerlines_Wizard_Polygons.htm")
        End Select
    End Sub

    Private Sub WizardControl_HelpClick() Handles WizardControl.HelpClick
        App.HelpNative.ShowWhatsThis(Me.Handle.ToInt32, "BD_App_Centerlines_Wizard_Polygons.htm")
    End Sub

    Private Sub WizardControl_CancelClick() Handles WizardControl.CancelClick
        Dim ans As MsgBoxResult
        ' Only Yes closes the form. No leaves the wizard open on the current page.
        ans = MsgBox("Are you sure you want to cancel?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel")
        If ans = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub WizardControl_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
        ' The width boxes already hold their default text before this page becomes current.
        ' Re-checking on entry makes the Finish button match those defaults without any typing.
        If NextPage Is OptionsPage Then
            FinishEvaluate2()
        End If
    End Sub


    Private Sub WizardControl_FinishClick() Handles WizardControl.FinishClick
        Dim pApp As IApplication = DirectCast(App.AppContext.MxApplication, IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = DirectCast(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Try
            Dim strTitle As String = Me.Text 'get the title of the wizard ****
            Dim strInput As String
            Dim pFeatLyr As IFeatureLayer
            Dim pInFClass As IFeatureClass
            Dim pOutFClass As IFeatureClass
            Dim strPath As String
            Dim boolOpenDelete As Boolean
            Dim dblMax As Double, dblMin As Double, strInOut As String

            strInput = cmbLay.Text 'layer name
            pFeatLyr = App.LayerLookup.GetLayer(strInput) 'pass layer name and get feature layer back
            pInFClass = pFeatLyr.FeatureClass 'get feature class from feature layer
            strPath = outputClass.fullName 'get the location of the output feature class

            ' When the output would replace an existing class, stop unless isSameFeatureClass
            ' returns True. The message goes in red to the wizard's description line, and the
            ' output path is cleared.
            If outputClass.classReplace AndAlso App.AppContext.isSameFeatureClass(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) = False Then
                Me.WizardControl.labDescription.Text = "Feature class with name " & outputClass.fullName & " is already open for editing in ArcMap; cannot overwrite feature class"
                Me.WizardControl.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If

            ' These conversions run again at click time. Text that does not parse throws, and the
            ' Catch below shows the error in a message box.
            dblMax = Convert.ToDouble(MaxTextBox.Text) 'get the max value
            dblMin = Convert.ToDouble(MinTextBox.Text) 'get the min value

            ' Only min greater than max is rejected. Equal values, such as the default 25 and 25,
            ' pass through.
            If dblMin > dblMax Then
                MsgBox("ERROR: The minimum value is greater than the maximum value. Please set a new value for either minimum or maximum.")
                Exit Sub
            End If

            If InRadioButton.Checked = True Then
                strInOut = "INSIDE"
            Else
                strInOut = "OUTSIDE"
            End If

            Dim boolSmooth As Boolean
            If SmoothCheckBox.Checked = True Then
                boolSmooth = True
            Else : boolSmooth = False
            End If

            Dim Run As New App.ResultLogoForm 'open up progress dialog ******
            Run.Text = strTitle 'set the title of the progress dialog ******
            Dim strResultMsg As String = String.Empty
            ' If the input check fails, the result form shows CheckInput's message, offset 20
            ' pixels up and left of the wizard. The wizard closes once that form is dismissed.
            If Not App.KeyTable.CheckInput(pInFClass, strResultMsg, Nothing) Then
                Run.ResultLabel.Text = strResultMsg
                Run.StartPosition = FormStartPosition.Manual
                Run.Left = Me.Left - 20
                Run.Top = Me.Top - 20
                Run.Owner = Me.Owner
                Dim dlgcheck_res As DialogResult = Run.ShowDialog
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            App.DialogHelper.addMessage(App.ResourceLoader.GetString(155480), strTitle, True)
            ' When the limit check fails, the wizard closes before DoCenterline runs, so no output
            ' class is written.
            If Not App.KeyTable.IsWithinLimit(App.KeyTable.ApplyFeatureLimit(100, pInFClass.FeatureCount(Nothing))) Then
                boolOpenDelete = App.NativeMethods.ShowLimitMessage(strTitle)
                App.DialogHelper.addMessage(App.ResourceLoader.GetString(54127), strTitle, True)
                App.DialogHelper.addMessage(App.ResourceLoader.GetString(54036), "", False)
                Run.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' strResultMsg is reused here. On failure DoCenterline may fill it, and it then
            ' becomes the text of the result form.
            pOutFClass = App.AppPaths.DoCenterline(pInFClass, strPath, dblMin, dblMax, strInOut, _
             boolSmooth, strResultMsg)

            If pOutFClass Is Nothing Then
                ' If DoCenterline returns Nothing without a message, a generic failure text is
                ' shown instead of a blank label.
                If strResultMsg = String.Empty Then 'this should not happen
                    Run.ResultLabel.Text = "Process failed"
                Else
                    Run.ResultLabel.Text = strResultMsg
                End If
                App.DialogHelper.addMessage(App.ResourceLoader.GetString(54021), strTitle, True)
                App.DialogHelper.addMessage(App.ResourceLoader.GetString(54036), "", False)
            Else
                ' The output is added to the map only when a class came back.
                App.LayerLookup.UpdateFeatureLayers(pOutFClass, pMap)
                Run.ResultLabel.Text = "Completed successfully"
                App.DialogHelper.addMessage(App.ResourceLoader.GetString(54127), strTitle, True)
                App.DialogHelper.addMessage(App.ResourceLoader.GetString(54036), "", False)
            End If
            Run.StartPosition = FormStartPosition.Manual 'make progress dialog placement manual ******
            Run.Left = Me.Left
            Run.Top = Me.Top
            Run.Owner = Me.Owner 'set the progress dialog owner to the dialog (not the tool) ******
            ' ShowDialog is modal, so the wizard closes only after the user dismisses the result
            ' form.
            Dim dlgrun_res As DialogResult = Run.ShowDialog 'show progress dialog ******
            Me.Close() 'close dialog
            Me.Finalize()
        Catch ex As Exception
            App.DialogHelper.addMessage(App.ResourceLoader.GetString(54021), Me.Text, True)
            App.DialogHelper.addMessage(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'Name: cmbLay_SelectedIndexChanged
        'Description: This function runs when a layer has been selected from the
        '   dropdown list of layers.  It shows the output controls and displays
        '   the units of the selected layer's spatial reference.

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pOutFC As IFeatureClass
        Dim pOutFLay As IFeatureLayer
        Dim pOutGDS As IGeoDataset
        Dim pOutGC As ISpatialReference2
        pOutFLay = App.LayerLookup.GetLayer(cmbLay.Text)
        pOutFC = pOutFLay.FeatureClass
        pOutGDS = pOutFC
        pOutGC = pOutGDS.SpatialReference
        ' Both width labels show the same units, because min and max are measured in the selected
        ' layer's spatial reference.
        UnitsLabel.Text = App.NativeMethods.getUnits(pOutGC)
        Units2Label.Text = App.NativeMethods.getUnits(pOutGC)
        FinishEvaluate()
    End Sub
    
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'Name: cmdResultShape_Click
        'Description: This function lets the user select an output location/name through the 
        '   standard ArcGIS shapefile save dialog.  It saves the selected filename (including
        '   the full path) to a textbox.

        'Check that a input layer has been selected
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Please select an input layer", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        Dim strCaption As String = "ArcGIS Open Save dialog"
        'Get the folder to start searching from
        If App.AppContext.GetLocationD(strCaption, outputClass, Me) Then
            ' On cancel the path is cleared, so FinishEvaluate keeps Next disabled.
            txtResult.Text = outputClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        FinishEvaluate()


    End Sub
    Private Sub FinishEvaluate()
        'Name: FinishEvaluate
        'Description: This function provides checks for the necessary info to through a
        '   while the user is inputing infomormation.--right now it see's if the output
        '   a input layer and a output shapefile-name has been selected.

        'Check if the input layer combobox has a selected layer
        Dim sWarn As String = String.Empty
        ' Next is enabled only when both a layer and an output path are present. The layer check
        ' comes first, so a path alone is not enough.
        If cmbLay.SelectedIndex < 0 Then
            Me.WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.WizardControl.CurrentPage.NextEnabled = False
            Exit Sub

        Else
            Me.WizardControl.CurrentPage.NextEnabled = True
        End If
    End Sub
    Private Sub MaxTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaxTextBox.KeyPress
        Dim txt As TextBox = DirectCast(sender, TextBox)
        ' Setting Handled to True drops the typed character. AllowOnlyDecimal decides which keys
        ' get through.
        e.Handled = App.NativeMethods.AllowOnlyDecimal(txt, e.KeyChar, False)
    End Sub
    Private Sub MinTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MinTextBox.KeyPress
        Dim txt As TextBox = DirectCast(sender, TextBox)
        e.Handled = App.NativeMethods.AllowOnlyDecimal(txt, e.KeyChar, False)
    End Sub

    Private Sub FinishEvaluate2()
        'Name: FinishEvaluate2
        'Description: This function provides checks for the fill out of the next page of the
        '   wizard--the minimum and maximum width.

        'Check if the input layer combobox has a selected layer
        If cmbLay.SelectedIndex < 0 Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' An empty box disables Finish before any conversion is tried.
        If MaxTextBox.Text = String.Empty Or MinTextBox.Text = String.Empty Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            ' Text that does not parse, or a zero in either box, keeps Finish disabled.
            Dim dblMaxVal As Double, dblMinVal As Double
            If (Not Double.TryParse(MaxTextBox.Text, dblMaxVal)) OrElse (Not Double.TryParse(MinTextBox.Text, dblMinVal)) OrElse (dblMaxVal = 0 Or dblMinVal = 0) Then
                Me.WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                Me.WizardControl.CurrentPage.FinishEnabled = True
            End If

        End If
    End Sub
    Private Sub MaxTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxTextBox.TextChanged
        FinishEvaluate2()
    End Sub

    Private Sub MinTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinTextBox.TextChanged
        FinishEvaluate2()
    End Sub
End Class
End Namespace
