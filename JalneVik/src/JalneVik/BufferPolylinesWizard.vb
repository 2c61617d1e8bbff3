' Runs a wizard that buffers the polylines of a chosen map layer. The constructor fills the layer
' list. Choosing a layer loads its numeric fields and units, and picking an output target fills
' outputData. checkfinish enables or disables Next on the current page, and checkfinish2 does the
' same for Finish when the options page is left; both apply the same distance rules. On Finish the
' form's options become arguments for BufferBuilder.BufferPolylines, after a feature-class check
' and a feature-count check. The result layer is added to the focus map, and a ResultLogoForm
' reports the outcome before the wizard closes.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
Public Class BufferPolylinesWizard

    ''' <summary>
    ''' Output target chosen in cmdResultShape_Click through AppContext.SetOutputData; the Finish
    ''' handler reads its fullName, classReplace, locationPath, baseName and locationCategory, so
    ''' Finish depends on that click having succeeded.
    ''' </summary>
    Private outputData As AppContext.DatasetNameInfo

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim n As Integer
        Dim layerList As New Collection
        ' The filter string from the resource table decides which layers LayerLookup returns; only
        ' those names are offered in cmbLay.
        Dim layerFilter As String = ResourceLoader.GetString(9338)
        layerList = LayerLookup.GetLayerNames(layerFilter)

        ' A Nothing result and an empty collection both end with the same message and close the
        ' form, so the wizard never opens without a layer to choose.
        If layerList Is Nothing Then
            Dim answer As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If

        If layerList.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Close()
        Else
            ' The VB Collection is 1-based, so the loop runs from 1 to Count, not from 0.
            For n = 1 To layerList.Count
                cmbLay.Items.Add(layerList(n))
            Next
            DissolveCheck.Visible = True
            LayerPage.HelpText = ResourceLoader.GetString(42429)
            ' Both pages share the same help text.
            OptionsPage.HelpText = LayerPage.HelpText
        End If
    End Sub

    Private Sub BufferPolylinesWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            HelpNative.WinHelp(Me.Handle.ToInt32, "ETProGeoWizards.chm > hid151_b")
        End If
    End Sub

    Private Sub BufferPolylinesWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.WinHelp(Me.Handle.ToInt32, "ETProGeoWizards.chm > hid151_b")
    End Sub
    Private Sub BufferPolylinesWizard_CancelClick() Handles MainWizard.CancelClick
        ' Closing happens only on an explicit Yes; No leaves the session and all entered values as
        ' they were.
        Dim i As MsgBoxResult = MsgBox("Do you want to cancel this Wizard session?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "BuFfEr iT")
        If i = MsgBoxResult.Yes Then Me.Close()
    End Sub
    Private Sub BufferPolylinesWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is re-evaluated only when moving on from the options page, so FinishEnabled
        ' reflects the options as they stood at that moment.
        If page Is OptionsPage Then
            checkfinish2()
        End If
    End Sub
    Private Sub BufferPolylinesWizard_FinishClick() Handles MainWizard.FinishClick
        Dim bufferDistance As Double
        Dim dissolve As Boolean
        Dim useNameField As Boolean
        Dim flatEnds As Boolean
        Dim checkForShp As ResultLogoForm
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim lLayer As IFeatureLayer
        Dim pLayFeatClass As IFeatureClass
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim resultClass As IFeatureClass
        Dim callerName As String = Me.Text
        Dim nameValue As String

        Dim layerName As String = Me.cmbLay.Text
        lLayer = LayerLookup.GetFeatureLayer(layerName)
        pLayFeatClass = lLayer.FeatureClass
        Dim errorString As String
        ' From here layerName holds the upper-cased output name rather than the source layer name;
        ' this is the value BufferPolylines receives as its second argument.
        layerName = UCase(outputData.fullName)
        Dim outSide As String
        Dim wrote As Boolean
        Dim fl As String
        Dim bo As Boolean
        Dim otherText As String

        ' The output location is re-checked only when the target replaces an existing class; a
        ' failure leaves the wizard open with a red message and clears the output box so the user
        ' must pick again.
        If outputData.classReplace Then
            If AppContext.CheckLocation(outputData.locationPath, outputData.baseName, outputData.locationCategory) = False Then
                MainWizard.labDescription.Text = "This feature class is invalid: " & outputData.fullName & " !"
                MainWizard.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' In field mode the distance passed is 0 and nameValue carries the field name; in fixed
        ' mode nameValue is the literal "EachFeature". A non-numeric box leaves bufferDistance at
        ' its default of 0.
        If Me.NumericFieldCheck.Checked = True Then
            useNameField = True
            nameValue = Me.FieldCombo.Text
            bufferDistance = 0
        Else
            useNameField = False
            If IsNumeric(BufferDistanceBox.Text) = True Then
                bufferDistance = BufferDistanceBox.Text
            End If
            nameValue = "EachFeature"
        End If

        ' flatEnds is the inverse of the Round option, and the call below passes Not flatEnds, so
        ' BufferPolylines receives True for round ends.
        If Me.RoundOption.Checked = True Then
            flatEnds = False
        Else
            flatEnds = True
        End If

        ' Only one side option can drive the value; if neither the zero nor the one option is
        ' checked, the side falls through to "Right".
        If Me.SideZeroOption.Checked = True Then
            outSide = "Both"
        ElseIf Me.SideOneOption.Checked = True Then
            outSide = "Left"
        Else
            outSide = "Right"
        End If

        dissolve = Me.DissolveCheck.Checked
        errorString = String.Empty
        checkForShp = New ResultLogoForm
        checkForShp.Text = callerName

        ' A failed feature-class check shows its error in the result form, placed 20 pixels up and
        ' left of the wizard, then closes the wizard without buffering.
        If KeyTable.CheckFeatureClass(pLayFeatClass, errorString, Nothing) = False Then
            checkForShp.ResultLabel.Text = errorString
            checkForShp.StartPosition = FormStartPosition.Manual
            checkForShp.Left = Me.Left - 20
            checkForShp.Top = Me.Top - 20
            checkForShp.Owner = Owner
            Dim result As DialogResult
            result = checkForShp.ShowDialog
            checkForShp.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        fl = "4 FEATURES IS NOT ACCEPTABLE LIMIT"
        bo = True
        DialogHelper.SetText(fl, callerName, bo)
        ' The source feature count and 100 go through KeyTable.Limit and KeyTable.IsAllowed; when
        ' that is refused, the DialogHelper state is updated, the result form is disposed unshown,
        ' and the wizard closes before any buffering.
        If KeyTable.IsAllowed(KeyTable.Limit(100, pLayFeatClass.FeatureCount(Nothing))) = False Then
            wrote = NativeMethods.WriteLines(callerName)
            fl = "0 BE CLOSED"
            bo = True
            Dim done As Boolean
            done = DialogHelper.SetText(fl, callerName, bo)
            DialogHelper.SetText("OptVar", "", False)
            checkForShp.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        resultClass = BufferBuilder.BufferPolylines(pLayFeatClass, layerName, outSide, Not flatEnds, dissolve, useNameField, bufferDistance, nameValue, errorString)
        ' A Nothing result means failure; the label shows the error text from BufferPolylines, or
        ' a generic message when none was set.
        If resultClass IsNot Nothing Then
            LayerLookup.AddResultLayer(resultClass, pMap)
            checkForShp.ResultLabel.Text = "Buffer success can be closed "
            fl = "0 BE CLOSED"
            bo = True
            DialogHelper.SetText(fl, callerName, bo)
            fl = "OptVar"
            otherText = ""
            bo = False
            Dim saved As Boolean = DialogHelper.SetText(fl, otherText, bo)
        Else
            If errorString = String.Empty Then
                checkForShp.ResultLabel.Text = "Buffer fail !!"
            Else
                checkForShp.ResultLabel.Text = errorString
            End If
            otherText = "1 BAD NEWS"
            bo = True
            Dim failed As Boolean = DialogHelper.SetText(otherText, callerName, bo)
            otherText = "OptVar"
            fl = ""
            bo = False
            DialogHelper.SetText(otherText, fl, bo)
        End If

        ' The result form opens modally at the wizard's own position, so the wizard closes only
        ' after the user dismisses it.
        checkForShp.StartPosition = FormStartPosition.Manual
        checkForShp.Left = Me.Left
        checkForShp.Top = Me.Top
        checkForShp.Owner = Owner
        checkForShp.ShowDialog()
        checkForShp.Dispose()
        Me.Close()

        ' The document and map references are shared with the host and are left for it to manage.
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pLayFeatClass As IFeatureClass
        Dim pFeatSel As IFeatureSelection
        Dim FeatLayer As IFeatureLayer
        Dim pGDS As IGeoDataset
        Dim pSelSet As ISelectionSet
        Dim pSR As ISpatialReference2
        FeatLayer = LayerLookup.GetFeatureLayer(cmbLay.Text)
        pLayFeatClass = FeatLayer.FeatureClass
        pGDS = CType(pLayFeatClass, IGeoDataset)
        ' The units label comes from the source class's spatial reference, showing what unit a
        ' typed distance is measured in.
        pSR = pGDS.SpatialReference
        Me.UnitsLabel.Text = NativeMethods.GetSpatialUnit(pSR)
        pFeatSel = FeatLayer
        pSelSet = pFeatSel.SelectionSet

        ' The output and distance controls are revealed only once a layer is chosen; the field
        ' list is refilled for that layer before the Next check runs.
        labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.DistanceGroup.Visible = True
        Call pFill_fLDFldsAndSelected_featLayer(Me.cmbLay.Text)
        checkfinish()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' Without a chosen layer no output target can be set, so the handler exits before
        ' SetOutputData.
        If cmbLay.SelectedIndex < 0 Then
            Dim i As MsgBoxResult
            i = MsgBox("Select a shape " & vbNewLine & "Would you like to return to BuFfEr iT and select a shape ?", MsgBoxStyle.OkOnly, "BuFfEr iT")
            Exit Sub
        End If

        ' If SetOutputData fails, the box is cleared, which keeps Next disabled through
        ' checkfinish.
        If AppContext.SetOutputData("Buffered polyLines", outputData, Me) = True Then
            Me.txtResult.Text = outputData.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        checkfinish()
    End Sub


    Private Sub checkfinish()

        ' Checks run in order: a layer is chosen, an output is named, then the distance source is
        ' valid. The first failure disables Next and returns.
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Dim pLayFeatClass As IFeatureClass
        Dim pLayer As IFeatureLayer

        pLayer = LayerLookup.GetFeatureLayer(cmbLay.Text)
        pLayFeatClass = pLayer.FeatureClass

        If Me.NumericFieldCheck.Checked Then
            Dim usingField As Boolean = True
            Dim distanceField As String = Me.FieldCombo.Text

            If Len(Trim(distanceField)) = 0 Then
                Me.MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            ' FindField returns -1 when no field has that name, so a typed name absent from the
            ' class also blocks Next.
            If pLayFeatClass.FindField(distanceField) = -1 Then
                Me.MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        Else
            Dim theDistance As Double
            If IsNumeric(Me.BufferDistanceBox.Text) = True Then
                theDistance = Me.BufferDistanceBox.Text
                ' Only a positive number passes; for example "0" parses but fails here, while
                ' "2.5" enables Next.
                If theDistance <= 0 Then
                    Me.MainWizard.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            Else
                Me.MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If

        End If

        Me.MainWizard.CurrentPage.NextEnabled = True

    End Sub

    Private Sub checkfinish2()

        ' Same rules as checkfinish, without the output-name test, and they drive FinishEnabled
        ' instead of NextEnabled.
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim pLayFeatClass As IFeatureClass
        Dim pLayer As IFeatureLayer

        pLayer = LayerLookup.GetFeatureLayer(cmbLay.Text)
        pLayFeatClass = pLayer.FeatureClass

        If Me.NumericFieldCheck.Checked Then
            Dim usingField As Boolean = True
            Dim distanceField As String = Me.FieldCombo.Text

            If Len(Trim(distanceField)) = 0 Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            If pLayFeatClass.FindField(distanceField) = -1 Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            Dim theDistance As Double
            If IsNumeric(Me.BufferDistanceBox.Text) = True Then
                theDistance = Me.BufferDistanceBox.Text
                If theDistance <= 0 Then
                    Me.MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub chkNumField_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumericFieldCheck.CheckedChanged

        ' Exactly one of the two distance inputs is visible, matching the mode that checkfinish
        ' and the Finish handler read.
        If NumericFieldCheck.Checked = True Then
            Me.FieldCombo.Visible = True
            Me.BufferDistanceBox.Visible = False
        Else
            Me.FieldCombo.Visible = False
            Me.BufferDistanceBox.Visible = True
        End If
        checkfinish()
    End Sub


    Private Sub txtBufferDistance_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BufferDistanceBox.KeyPress

        Dim KeyAscii As Char
        Dim theBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyAscii = eventArgs.KeyChar
        ' Setting Handled to True discards the typed character, so NativeMethods.NumericKeyPress
        ' decides which keys reach the box.
        eventArgs.Handled = NativeMethods.NumericKeyPress(theBox, KeyAscii, False)

    End Sub

    Private Sub txtBufferDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BufferDistanceBox.TextChanged
        checkfinish()
    End Sub

    Private Sub pFill_fLDFldsAndSelected_featLayer(ByVal layName As String)

        Dim pFlayer As IFeatureLayer
        Dim n As Integer
        Dim theField As IField = Nothing
        Dim pFields As IFields

        pFlayer = LayerLookup.GetFeatureLayer(layName)
        Dim pFeatClass As IFeatureClass = pFlayer.FeatureClass
        pFields = pFeatClass.Fields

        Try
            ' The list is cleared first, so switching layers never mixes field names from two
            ' classes.
            FieldCombo.Items.Clear()

            For n = 0 To pFields.FieldCount - 1
                theField = pFields.Field(n)
                Select Case theField.Type
                    ' Only short and long integer, single and double fields are offered, since the
                    ' chosen field supplies a per-feature distance.
                    Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                        FieldCombo.Items.Add(theField.Name)
                End Select
            Next
            Exit Sub
        Catch
            Exit Sub
        End Try
    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        ' Picking a field re-runs the Next check, which verifies that the name exists in the
        ' class.
        checkfinish()

    End Sub

End Class
End Namespace
