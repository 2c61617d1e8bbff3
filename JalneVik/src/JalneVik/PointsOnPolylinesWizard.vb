' Runs a wizard that takes a layer from the current map, an output feature class, a station
' distance, a side choice and a tolerance, and then calls OutputBuilder.PointsAlongLinesWithOffset
' to build the output and add it to the focus map. The constructor fills the layer list. Choosing
' a layer shows its units and the output controls. Browsing fills outputClassInfo, and Next is
' enabled only once both a layer and an output are chosen. Text changes on the options page decide
' whether Finish is enabled. Finish then replaces any existing output, parses the inputs, runs the
' KeyTable checks, builds the output and shows the result form before closing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports App
Namespace JalneVik
Public Class PointsOnPolylinesWizard

    ''' <summary>
    ''' This is filled by SelectOutputClass when the output is browsed, and read at finish for the replace check
    ''' and the output name.
    ''' </summary>
    Private outputClassInfo As AppContext.DatasetNameInfo

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' If the layer lookup returns Nothing or an empty collection, a message is shown and the form
    ''' closes before the default distance and help texts are set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim intNumLayers As Integer
        Dim intCount As Integer

        Dim strArLayers As Collection = New Collection
        strArLayers = LayerLookup.GetLayerNames(ResourceLoader.ane(9338))
        If strArLayers Is Nothing Then
            MsgBox(ResourceLoader.ane(203921), , ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        If strArLayers.Count = 0 Then
            Dim msgResponse As MsgBoxResult = MsgBox(ResourceLoader.ane(203921), , ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        Else
            'Populate combobox with layers from current data frame
            intNumLayers = strArLayers.Count

            ' Visual Basic Collection indexes start at 1, so the loop runs from 1 to Count and
            ' adds names in the order the lookup returned them.
            For intCount = 1 To intNumLayers
                Dim returncmb As Integer
                returncmb = LayerComboBox.Items.Add(strArLayers(intCount))
            Next

            ' Setting this text raises TextChanged, which runs the Finish check once during
            ' construction, on the layer page; Finish is turned off again there.
            StationDistanceTextBox.Text = (0.5).ToString()
            LayerPage.FinishEnabled = False
            LayerPage.HelpText = ResourceLoader.ane(38216)
            OptionsPage.HelpText = LayerPage.HelpText
        End If
    End Sub

#End Region

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PointsOnPolylinesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(261733))
            Case Else

        End Select
    End Sub

    Private Sub MainWizard_WizHelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(261733))
    End Sub

    ''' <summary>
    ''' Answering No leaves the wizard open with all entries unchanged.
    ''' </summary>
    Private Sub MainWizard_WizCanceled() Handles MainWizard.CancelClick
        Dim msgResponse As MsgBoxResult
        msgResponse = MsgBox(ResourceLoader.ane(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.ane(203440))
        If msgResponse = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Finish was turned off on the layer page during construction, so the options page re-runs the
    ''' check for the distance text already in its box.
    ''' </summary>
    Private Sub MainWizard_StepChanged(ByVal x As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If x Is Me.OptionsPage Then
            UpdateFinishButton()
        End If
    End Sub
    ''' <summary>
    ''' Any exception, including a failed number conversion below, goes to the Catch block, which
    ''' leaves the wizard open instead of closing it.
    ''' </summary>
    Private Sub MainWizard_WizFinished() Handles MainWizard.FinishClick
        Dim mxApp As IApplication
        mxApp = AppContext.MxApplication
        Dim Map As IMap
        Dim MxDoc As IMxDocument
        MxDoc = mxApp.Document
        Map = MxDoc.FocusMap

        Try
            Dim strFormTitle = Me.Text
            Dim strLayer = LayerComboBox.Text
            Dim strFeatureClassName = outputClassInfo.fullName
            Dim lngToleranceIn As Double
            Dim lngStationDistIn As Double


            'Check whether feature class exists
            If outputClassInfo.classReplace = True Then
                ' When an existing class is to be replaced and DeleteExistingClass returns False, the run stops
                ' and the wizard stays open, with the message shown in red in its description.
                If Not AppContext.DeleteExistingClass(outputClassInfo.locationPath, outputClassInfo.baseName, outputClassInfo.locationCategory) Then
                    MainWizard.labDescription.Text = ResourceLoader.ane(203465) + outputClassInfo.fullName + ResourceLoader.ane(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            If ToleranceTextBox.Text <> String.Empty Then
                ' An empty tolerance box counts as 0.
                lngToleranceIn = CType(ToleranceTextBox.Text, Double)
            Else : lngToleranceIn = 0
            End If

            ' Unlike tolerance, there is no empty check here. Finish is enabled only when
            ' UpdateFinishButton finds this text parses as a Double.
            lngStationDistIn = CType(StationDistanceTextBox.Text, Double)
            Dim strSide As String
            ' If neither of the first two side options is checked, the third resource string is
            ' used.
            If Side0Option.Checked Then
                strSide = ResourceLoader.ane(55840)
            ElseIf Side1Option.Checked Then
                strSide = ResourceLoader.ane(55820)
            Else
                strSide = ResourceLoader.ane(55829)
            End If
            Dim strMessage As String
            strMessage = String.Empty
            Dim frm As New ResultLogoForm

            frm.Text = strFormTitle

            Dim returnFeatClass As IFeatureClass = Nothing
            Dim pILayer = LayerLookup.GrabLayer(strLayer)
            Dim pIFclass As IFeatureClass = pILayer.FeatureClass
            ' When KeyTable.ew returns False, the run stops before any output is built. The result
            ' form shows the text then held in strMessage, placed 20 pixels up and left of the
            ' wizard, and the wizard closes once it is dismissed.
            If KeyTable.ew(pIFclass, strMessage, Nothing) = False Then
                frm.ResultLabel.Text = strMessage
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = (Me.Left - 20)
                frm.Top = (Me.Top - 20)
                frm.Owner = Me.Owner
                Dim msgResponse As MsgBoxResult = frm.ShowDialog()
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim Msg As String
            Msg = ResourceLoader.ane(155480)
            ' Every path after this point, including the Catch block, calls ShowMessage again with
            ' the 54036 text and False.
            DialogHelper.ShowMessage(Msg, strFormTitle, True)

            'Check number of records
            If KeyTable.gc(KeyTable.fc(100, pIFclass.FeatureCount(Nothing))) = False Then
                Dim blnGoBackOne As Boolean = NativeMethods.ht(strFormTitle)
                Msg = ResourceLoader.ane(54127)
                DialogHelper.ShowMessage(Msg, strFormTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' A Nothing result counts as failure. The failure branch still shows the result form,
            ' with a failure message.
            returnFeatClass = OutputBuilder.PointsAlongLinesWithOffset(pIFclass, strFeatureClassName, lngStationDistIn, strSide, lngToleranceIn)
            If returnFeatClass IsNot Nothing Then
                LayerLookup.AddFeatureClassToMap(returnFeatClass, Map)
                frm.ResultLabel.Text = ResourceLoader.ane(137087)
                Msg = ResourceLoader.ane(54127)
                DialogHelper.ShowMessage(Msg, strFormTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            Else
                ' When strMessage is still empty, a generic failure text is shown instead.
                If strMessage = String.Empty Then
                    frm.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    frm.ResultLabel.Text = strMessage
                End If
                Msg = ResourceLoader.ane(54021)
                DialogHelper.ShowMessage(Msg, strFormTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            End If
            ' The result form opens at the wizard's own position and is owned by the wizard's
            ' owner. The wizard closes only after the result form is dismissed.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = (Me.Left)
            frm.Top = (Me.Top)
            frm.Owner = Me.Owner
            Dim msgRespon As MsgBoxResult = frm.ShowDialog()
            frm.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, , Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' The units label is filled from the selected layer's spatial reference, so the distance and
    ''' tolerance inputs can be read in those units. The output controls stay hidden until the first
    ''' layer is picked.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Dim pFeatClass As IFeatureClass
        Dim pIFeatLay As IFeatureLayer
        Dim pFeatSel As IFeatureSelection
        Dim pIGeoDataset As IGeoDataset
        Dim pSpRf As ISpatialReference2
        Dim pSelSet As ISelectionSet

        pIFeatLay = LayerLookup.GrabLayer(LayerComboBox.Text)
        pFeatClass = pIFeatLay.FeatureClass
        pIGeoDataset = pFeatClass
        pSpRf = pIGeoDataset.SpatialReference
        UnitsLabel.Text = NativeMethods.GetUnits(pSpRf)
        pFeatSel = pIFeatLay
        pSelSet = pFeatSel.SelectionSet


        ResultHintLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        UpdateNextButton()

    End Sub

    ''' <summary>
    ''' A layer must be chosen before the output can be browsed.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If LayerComboBox.SelectedIndex < 0 Then
            Dim msgResponse As MsgBoxResult = MsgBox(ResourceLoader.ane(205145), , ResourceLoader.ane(148))
            Exit Sub
        End If

        ' txtResult mirrors the chosen output. It is cleared when SelectOutputClass fails, which keeps Next
        ' disabled.
        If AppContext.SelectOutputClass(ResourceLoader.ane(203880), outputClassInfo, Me) Then
            txtResult.Text = outputClassInfo.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Me.UpdateNextButton()
    End Sub
    ''' <summary>
    ''' This acts on whichever page is current, and it is called from the layer page's layer and
    ''' output controls.
    ''' </summary>
    Private Sub UpdateNextButton()
        'enable Next button if Shapefile is selected
        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the station distance is checked. Values below 0 or above 1 are replaced by resource
    ''' strings, and that assignment raises TextChanged, which runs this method again on the new
    ''' text. For example, typing 1.5 gives a value above 1, so the text is replaced and Finish is
    ''' set again after the second pass.
    ''' </summary>
    Private Sub UpdateFinishButton()
        Dim dStation As Double
        If StationDistanceTextBox.Text = String.Empty OrElse Not Double.TryParse(StationDistanceTextBox.Text, dStation) Then
            MainWizard.CurrentPage.FinishEnabled = False
        Else
            If CDbl(StationDistanceTextBox.Text) < 0 Then
                StationDistanceTextBox.Text = ResourceLoader.ane(74199)
            ElseIf CDbl(StationDistanceTextBox.Text) > 1 Then
                StationDistanceTextBox.Text = ResourceLoader.ane(53375)
            End If
            MainWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Both numeric boxes share one filter. Keys for which FilterNumericKey returns True are discarded.
    ''' </summary>
    Private Sub NumericTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles StationDistanceTextBox.KeyPress, ToleranceTextBox.KeyPress
        ' This handler is wired only to the two TextBox controls, so the cast matches the sender.
        Dim textBox As System.Windows.Forms.TextBox
        textBox = CType(sender, TextBox)
        e.Handled = NativeMethods.FilterNumericKey(textBox, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Edits to the tolerance box also re-run the Finish check, although that check reads only the
    ''' station distance.
    ''' </summary>
    Private Sub NumericTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StationDistanceTextBox.TextChanged, ToleranceTextBox.TextChanged
        UpdateFinishButton()
    End Sub

End Class

End Namespace
