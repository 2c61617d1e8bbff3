' Runs a wizard that applies one of three polygon operations, chosen by the key passed to the
' constructor, to an input layer and a second polygon layer of the current map, within a user-set
' tolerance. The constructor lists the map's polygon layers and sets captions for the chosen key.
' Picking an input layer fills the second list, seeds the tolerance, and shows its units. The
' output button stores the destination in outputClass. EnableWizardButtons gates Next and
' FindBufferDistanceFromLayer gates Finish. On Finish, wizardFunction picks the FeatureMerger
' call, and the result is added to the focus map and reported in a modal result form.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports JalneVik.Localisation
Imports App


Namespace JalneVik
Public Class ClipEraseWizard
    Private pInLay As String
    ''' <summary>
    ''' Holds the tolerance read from the input layer each time the input selection changes.
    ''' </summary>
    Private dblInXYTolerance As Double
    ''' <summary>
    ''' Set by the save-as dialog in cmdOutNameAttr_Click; Finish reads its full name, replace flag
    ''' and location from here.
    ''' </summary>
    Private outputClass As App.AppContext.DatasetNameInfo
    Private pClipPath As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Mode key fixed in the constructor and read by the captions, help handlers and Finish to pick
    ''' the same operation throughout.
    ''' </summary>
    Private wizardFunction As String
    Public Sub New(ByVal sFun As String)
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        Me.InitializeComponent()
        wizardFunction = sFun

        ' Both a Nothing collection and an empty one close the form with the same message, since
        ' the wizard needs at least one polygon layer.
        Dim oLayCol As New Collection
        If wizardFunction = msVelriVan4_2 Then
            oLayCol = LayerLookup.GetETPolygonLayersName("")
        Else
            oLayCol = LayerLookup.GetETPolygonLayersName("")
        End If
        If oLayCol Is Nothing Then
            MsgBox(sError6112)
            Me.Close()
            Exit Sub
        End If
        If oLayCol.Count = 0 Then
            MsgBox(sError6112)
            Me.Close()
            Exit Sub
        End If
        ' The Visual Basic Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To oLayCol.Count
            Me.LayerComboBox.Items.Add(oLayCol(i))
        Next
        ' If wizardFunction matches none of these keys, the captions and help text keep their designer
        ' values.
        If wizardFunction = msVelriVan14136 Then
            Me.Text = sNorlaTros14213
            MainWizard.HelpTitle = msVelriVan14136
            LayerPromptLabel.Text = msVelriVan15285
            labClipLayer.Text = msVelriVan14220
            LayerPage.HelpText = msVelriVan14981
        ElseIf wizardFunction = msETGeowizConvertGPXFiles Then
            Me.Text = msE4_2EraseByAttributes
            MainWizard.HelpTitle = msETGeowizConvertGPXFiles
            LayerPromptLabel.Text = msVelriVan15285
            labClipLayer.Text = msE4_2ClipLayer
            LayerPage.HelpText = msVelriVanConvertGPXFiles
        ElseIf wizardFunction = msVelriVan4_2 Then
            Me.Text = msVelriVan4_4Cap
            MainWizard.HelpTitle = msVelriVan4_4Cap
            LayerPromptLabel.Text = msVelriVan4_2C
            labClipLayer.Text = msVelriVan4_2D
            LayerPage.HelpText = msVelriVan4_4Help
        End If
        ' The result page reuses the layer page's help text, so the description label shows the
        ' mode-specific text on both pages.
        ResultPage.HelpText = LayerPage.HelpText
    End Sub


    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button; the first two keys share one
    ''' topic, and an unmatched key opens nothing.
    ''' </summary>
    Private Sub ClipEraseWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1

                If wizardFunction = msVelriVan14136 Then
                    HelpNative.OpenHelpTopic(Me.Handle.ToInt32, sHTMEraseBy)
                ElseIf wizardFunction = msETGeowizConvertGPXFiles Then
                    HelpNative.OpenHelpTopic(Me.Handle.ToInt32, sHTMEraseBy)
                ElseIf wizardFunction = msVelriVan4_2 Then
                    HelpNative.OpenHelpTopic(Me.Handle.ToInt32, sHTML4_4)
                End If
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        If wizardFunction = msVelriVan14136 Then
            HelpNative.OpenHelpTopic(Me.Handle.ToInt32, sHTMEraseBy)
        ElseIf wizardFunction = msETGeowizConvertGPXFiles Then
            HelpNative.OpenHelpTopic(Me.Handle.ToInt32, sHTMEraseBy)
        ElseIf wizardFunction = msVelriVan4_2 Then
            HelpNative.OpenHelpTopic(Me.Handle.ToInt32, sHTML4_4)
        End If
    End Sub

    ''' <summary>
    ''' Cancelling asks for confirmation; answering No leaves the wizard open with its inputs
    ''' intact.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim resp As MsgBoxResult = MsgBox(msError4956, MsgBoxStyle.YesNo + MsgBoxStyle.Question, sError4997)
        If resp = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Revalidating when entering the result page makes the Finish state match the current
    ''' tolerance and target selection.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If nextPage Is ResultPage Then
            FindBufferDistanceFromLayer()
        End If
    End Sub
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication = App.AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim sWizardName As String = Me.Text
        Dim fResult As ResultLogoForm = Nothing
        Try
            Dim sTarget As String
            Dim sTarClipLay As String
            Dim dist As Double
            Dim outPath As String
            sTarget = Me.LayerComboBox.Text
            sTarClipLay = Me.TargetLayerComboBox.Text
            ' The output's full name is passed to each operation as the name of the class to
            ' create.
            Dim strLayer As String = outputClass.fullName
            ' When the user chose to replace an existing dataset, it is removed before anything
            ' runs; if removal fails, the message names the dataset and the method returns with
            ' nothing created.
            If outputClass.classReplace = True Then
                Dim classDeleted As Boolean = App.AppContext.BoundaryExit(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory)
                If classDeleted = False Then
                    MainWizard.labDescription.Text = msError4986 & outputClass.fullName & msERROR4987
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' CDbl parses using the current culture; text it cannot parse throws and is reported
            ' by the Catch block.
            dist = CDbl(Me.FuzzyTextBox.Text)
            outPath = String.Empty
            fResult = New ResultLogoForm

            fResult.Text = sWizardName
            Dim pResFeaClass As IFeatureClass = Nothing
            ' Both layers are found by the names shown in the combo boxes, so the lookups depend
            ' on the map still holding layers with those names.
            Dim pLayer As IFeatureLayer = LayerLookup.GetLayerByName(sTarget)
            Dim pInLayClass As IFeatureClass = pLayer.FeatureClass

            Dim pTaLayer As IFeatureLayer = LayerLookup.GetLayerByName(sTarClipLay)
            Dim pTaLayClass As IFeatureClass = pTaLayer.FeatureClass

            Dim dMsg2 As String = msVelriVan6926
            Dim bShow2 As Boolean = True

            ' This progress message is shown before the chosen operation starts, which may take a
            ' while on large layers.
            DialogHelper.xShow(dMsg2, sWizardName, bShow2)
            ' If wizardFunction matches none of these keys, pResFeaClass stays Nothing and the failure
            ' branch reports the result.
            If wizardFunction = msVelriVan14136 Then
                pResFeaClass = FeatureMerger.ClipFeaturesWithFuzzyMatchFromLayer(pInLayClass, pTaLayClass, strLayer, dist, msVelriVan5759, msVelriVanDefault1098, msVelriVanC4_2Polygon)
            ElseIf wizardFunction = msETGeowizConvertGPXFiles Then
                pResFeaClass = FeatureMerger.PointInVectorPoygon(pInLayClass, pTaLayClass, strLayer, dist)
            ElseIf wizardFunction = msVelriVan4_2 Then
                pResFeaClass = FeatureMerger.EraseFuzzyTolerence(pInLayClass, pTaLayClass, strLayer, dist)
            End If

            ' A returned class is added to the focus map; both branches then make the same pair of
            ' xShow calls, so only the result label differs.
            If Not pResFeaClass Is Nothing Then
                LayerLookup.DataLayer(pResFeaClass, pMap)
                fResult.ResultLabel.Text = msVelriVan10491
                Dim dMsg3 As String = msVelriVanOpenLogFile
                Dim bShow3 As Boolean = True
                Dim dMsg4 As String = msVelriVan840
                Dim sEmpty4 As String = ""
                Dim bShow4 As Boolean = False
                DialogHelper.xShow(dMsg3, sWizardName, bShow3)
                DialogHelper.xShow(dMsg4, sEmpty4, bShow4)
            Else
                ' With outPath still empty here, the generic failure text is shown rather than a
                ' path.
                If outPath = String.Empty Then
                    fResult.ResultLabel.Text = msVelriVan11027
                Else
                    fResult.ResultLabel.Text = outPath
                End If
                Dim dMsg3 As String = msVelriVanOpenLogFile
                Dim bShow3 As Boolean = True
                Dim dMsg4 As String = msVelriVan840
                Dim sEmpty4 As String = ""
                Dim bShow4 As Boolean = False
                DialogHelper.xShow(dMsg3, sWizardName, bShow3)
                DialogHelper.xShow(dMsg4, sEmpty4, bShow4)
            End If

            ' The result form opens over the wizard at the same position and owner; the wizard
            ' closes only after the user dismisses it.
            fResult.StartPosition = FormStartPosition.Manual
            fResult.Left = Me.Left
            fResult.Top = Me.Top
            fResult.Owner = Me.Owner
            Dim ir As DialogResult = fResult.ShowDialog
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' In Visual Basic, Err.Description holds the caught exception's message, and the
            ' native error details are appended after the separator text.
            Dim dMsg As String = Err.Description & msVelriVan5473 & NativeMethods.GetErrorDetails()
            Dim bShow As Boolean = True
            DialogHelper.xShow(dMsg, sWizardName, bShow)
        Finally
            ' This block runs on every exit from the Try, including the early Exit Sub.
            ' The document and map references are shared with the host and are left for it to manage.
            If fResult IsNot Nothing Then fResult.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Changing the input layer rebuilds the target list, resets the tolerance to the layer's own
    ''' value and updates the unit label.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        ResultPromptLabel.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Dim oLayCol2 As New Collection
        Dim pInputFClass As IFeatureClass
        Dim pInputFLayer As IFeatureLayer
        Dim InputGDataset As IGeoDataset
        Dim pInSpRF As ISpatialReference2

        ''------Fill Controls------------
        Me.TargetLayerComboBox.Items.Clear()
        Me.TargetLayerComboBox.Text = String.Empty
        '-------------add polygons-----------
        oLayCol2 = LayerLookup.GetETPolygonLayersName("")
        ' The input layer's name is left out of the target list, so the same layer cannot be
        ' chosen as both input and target.
        For i As Integer = 1 To oLayCol2.Count
            If Not Me.LayerComboBox.Text = CStr(oLayCol2(i)) Then Me.TargetLayerComboBox.Items.Add(oLayCol2(i))
        Next

        pInputFLayer = LayerLookup.GetLayerByName(Me.LayerComboBox.Text)
        pInputFClass = pInputFLayer.FeatureClass
        ' Setting the text below raises TextChanged, which revalidates the new tolerance; Finish
        ' stays off because the cleared target list has no selection.
        dblInXYTolerance = NativeMethods.GetFeatureHorDensInCM(pInputFClass)
        Me.FuzzyTextBox.Text = dblInXYTolerance.ToString(msLandXY)
        InputGDataset = pInputFClass
        pInSpRF = InputGDataset.SpatialReference
        ' The units label comes from the input class's spatial reference, so the tolerance is read
        ' in that layer's units.
        Me.FuzzyUnitsLabel.Text = NativeMethods.GetFeatureClassUnits(pInSpRF)
        EnableWizardButtons()

    End Sub

    ''' <summary>
    ''' An output name can be picked only after an input layer is chosen; cancelling the save dialog
    ''' clears the result text, which disables Next.
    ''' </summary>
    Private Sub cmdOutNameAttr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If LayerComboBox.SelectedIndex < 0 Then
            MsgBox(sWarning9984)
            Exit Sub
        End If

        Dim shpType As String = msGeoToolPolygonClass
        If App.AppContext.GetSaveAsFile(shpType, outputClass, Me) Then
            Me.txtResult.Text = outputClass.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        EnableWizardButtons()
    End Sub
    ''' <summary>
    ''' Next needs both an input layer and an output name. For example, a selected layer with an
    ''' empty result box keeps Next disabled until an output is picked.
    ''' </summary>
    Private Sub EnableWizardButtons()
        If LayerComboBox.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Setting Handled to True suppresses the key, so only characters TextBoxDecimal accepts reach
    ''' the box.
    ''' </summary>
    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FuzzyTextBox.KeyPress
        Dim txtBox As TextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.TextBoxDecimal(txtBox, e.KeyChar, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuzzyTextBox.TextChanged
        FindBufferDistanceFromLayer()
    End Sub

    ''' <summary>
    ''' Restores the tolerance read from the input layer; with no layer selected it only revalidates
    ''' the current text.
    ''' </summary>
    Private Sub btnFuzzyReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuzzyResetButton.Click
        If Not Me.LayerComboBox.SelectedIndex = -1 Then
            Dim dblXYTolerance As Double
            Dim pInputFClass As IFeatureClass
            Dim pInputFLayer As IFeatureLayer
            pInputFLayer = LayerLookup.GetLayerByName(Me.LayerComboBox.Text)
            pInputFClass = pInputFLayer.FeatureClass
            dblXYTolerance = NativeMethods.GetFeatureHorDensInCM(pInputFClass)
            Me.FuzzyTextBox.Text = dblXYTolerance.ToString(msLandXY)
        End If
        FindBufferDistanceFromLayer()
    End Sub

    ''' <summary>
    ''' Despite its name, this method validates the typed tolerance against the input layer and sets
    ''' Finish on the current page; it is called from the tolerance, reset, target and page-move
    ''' handlers.
    ''' </summary>
    Private Sub FindBufferDistanceFromLayer()
        Dim LayerMsg As String = String.Empty
        Dim bln As Boolean
        ' A True result with a message is a warning: it is shown in red but the check continues.
        ' False is an error: Next and Finish are disabled.
        If Not Me.LayerComboBox.SelectedIndex = -1 Then

            ' LayerMsg is passed in empty and may be filled by the check; the Boolean result
            ' decides between warning and error as noted above.
            bln = App.AppContext.BoundaryCheckNumerical(Me.LayerComboBox.Text, Me.FuzzyTextBox.Text, LayerMsg)

            If bln = True Then
                If LayerMsg.Length > 0 Then
                    Me.MainWizard.labDescription.Text = LayerMsg
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Else
                    Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
                    Me.MainWizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else

                Me.MainWizard.labDescription.Text = LayerMsg
                Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Me.MainWizard.CurrentPage.NextEnabled = False
                Me.MainWizard.CurrentPage.FinishEnabled = False

                Exit Sub
            End If
        End If

        ' Finish also needs a target layer. For example, a valid tolerance with target index -1
        ' leaves Finish off, while index 0 turns it on. When no input layer is selected, the
        ' validation above is skipped and only this test applies.
        If Me.TargetLayerComboBox.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Choosing a target layer reruns the validation so that Finish can become enabled.
    ''' </summary>
    Private Sub cmbLayClip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetLayerComboBox.SelectedIndexChanged
        FindBufferDistanceFromLayer()
    End Sub
End Class
End Namespace
