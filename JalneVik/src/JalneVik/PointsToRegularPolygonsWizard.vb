' A wizard form that lets the user pick a layer, an output location and polygon settings, then
' builds regular polygons around the layer's points and adds the result to the focus map. The
' constructor fills the layer list. Choosing a layer fills the type and size-field lists, and
' runControl then gates Next on page one. On page two, each change to the size settings reruns
' change_label_page2, which gates Finish. The layer must be chosen before the output location,
' because cmdResultShape_Click refuses otherwise. The output it fills into resultFileInfo is what
' Wizard1_FinishClick later reads for the path, the replace flag and the location.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class PointsToRegularPolygonsWizard
    ''' <summary>
    ''' Set by SelectOutputClass in cmdResultShape_Click and read in Wizard1_FinishClick. The output
    ''' box only shows a path after a successful selection, so Finish works from the last choice
    ''' that succeeded.
    ''' </summary>
    Private resultFileInfo As App.AppContext.DatasetNameInfo

    Public Sub New()
        ' Processes pending window messages before the controls are created.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim layerList As Collection = New Collection
        Dim layerFilter As String = App.ResourceLoader.ane(16459)
        ' A Nothing result and an empty list lead to the same message and close. The Nothing case
        ' needs its own test because reading Count on Nothing would throw.
        layerList = App.LayerLookup.GetLayerNames(layerFilter)

        If layerList Is Nothing Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        If layerList.Count = 0 Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
        Else
            ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
            For i = 1 To layerList.Count
                cmbLay.Items.Add(layerList(i))
            Next
            WizardPage1.HelpText = App.ResourceLoader.ane(269626)
            ' Both pages share one help text, which change_label_page2 copies into the description
            ' label once the inputs are valid.
            WizardPage2.HelpText = WizardPage1.HelpText
        End If
    End Sub

    Private Sub PointsToRegularPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' F1 opens the same help topic as the wizard's Help button.
        If e.KeyCode = Keys.F1 Then
            Dim helpKeyword As String = "pr_redispoint"
            App.HelpNative.ShowHelp(Me.Handle.ToInt32(), helpKeyword)
            Exit Sub
        End If

    End Sub

    Private Sub Wizard1_HelpClick() Handles WizardControl.HelpClick
        Dim helpKeyword As String = "pr_redispoint"
        App.HelpNative.ShowHelp(Me.Handle.ToInt32(), helpKeyword)
    End Sub

    Private Sub Wizard1_CancelClick() Handles WizardControl.CancelClick
        Dim Reply As Microsoft.VisualBasic.MsgBoxResult
        Reply = MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                        App.ResourceLoader.ane(203440))
        ' Any answer other than Yes leaves the wizard open with its inputs intact.
        If Reply <> MsgBoxResult.Yes Then Exit Sub

        Me.Close()
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal pageToMoveTo As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
        ' Page two's Finish state is worked out again on arrival, so it reflects inputs set before
        ' the move.
        If pageToMoveTo Is WizardPage2 Then
            change_label_page2()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles WizardControl.FinishClick

        Dim vApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim ActMap As ESRI.ArcGIS.Carto.IMap
        Dim mainDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = vApp.Document
        ActMap = mainDocument.FocusMap

        Dim useField As Boolean
        Dim firstAngle, polygonSize As Double
        Dim pfrmWaitingDialog As App.ResultLogoForm
        Dim polygonNum As Integer
        Dim inputLayerClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim layerInput As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim resultLayerClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim toolName, layerNameInput, tablePath, resultLayerPath, polygonType, fieldName As String
        Dim resultMxApp As Boolean
        Dim messageText As String
        Dim messageFlag As Boolean
        Dim extraText As String

        ' Any exception ends the handler with its message shown. The wizard then stays open, and
        ' the Finally still runs.
        Try
            toolName = Me.Text
            layerNameInput = Me.cmbLay.Text
            resultLayerPath = resultFileInfo.fullName

            Dim existingDeleted As Boolean
            ' When the chosen output is to replace an existing class, that class is deleted first.
            ' If the delete fails, the red message is shown and the output path is cleared, so the
            ' user must pick the output again, and the wizard stays open.
            If resultFileInfo.classReplace Then
                existingDeleted = App.AppContext.DeleteExistingClass(resultFileInfo.locationPath, resultFileInfo.baseName, resultFileInfo.locationCategory)

                If existingDeleted = False Then
                    WizardControl.labDescription.Text = "Result Shapefile: " & resultFileInfo.fullName & " already exists"
                    WizardControl.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' The side count is clamped to the range 3 to 100. Non-numeric text gives 3. For "-7",
            ' the absolute value 7 is in range, so Floor(7) gives 7. For "2" the result is 3, and
            ' for "250" it is 100.
            If Not IsNumeric(SidesTextBox.Text) Then
                polygonNum = 3
            Else
                If Math.Abs(CInt(SidesTextBox.Text)) < 3 Then
                    polygonNum = 3
                ElseIf Math.Abs(CInt(SidesTextBox.Text)) > 100 Then
                    polygonNum = 100
                Else
                    polygonNum = CInt(Math.Floor(Math.Abs(CDbl(SidesTextBox.Text))))
                End If
            End If

            fieldName = String.Empty
            useField = SizeCheckBox.Checked
            ' In field mode, each feature's size comes from the named field and the fixed size is
            ' passed as 0. Otherwise the width text is parsed. Finish is only enabled once that
            ' text is numeric and positive, and a parse failure here would go to the Catch block.
            If useField Then
                fieldName = WidthUnitsCombo.Text
                polygonSize = 0
            Else
                fieldName = String.Empty
                polygonSize = CDbl(WidthTextBox.Text)
            End If

            polygonType = TypeCombo.Text
            ' An empty type falls back to the first entry that cmbLay_SelectedIndexChanged puts in
            ' TypeCombo.
            If polygonType = "" Then
                polygonType = "ESRIGEOMETRYPOLYGON"
            End If

            ' The angle is negated before it is passed on, so 30 becomes -30. Non-numeric text
            ' gives 0.
            If Not IsNumeric(AngleTextBox.Text) Then
                firstAngle = 0
            Else
                firstAngle = CDbl(AngleTextBox.Text) * (-1)
            End If

            ' Starts empty and is passed to the input check. Whatever text it holds afterwards is
            ' shown in the result dialog when that check fails or when building returns Nothing.
            tablePath = String.Empty

            pfrmWaitingDialog = New App.ResultLogoForm
            pfrmWaitingDialog.Text = toolName

            resultLayerClass = Nothing

            layerInput = App.LayerLookup.GrabLayer(layerNameInput)

            inputLayerClass = layerInput.FeatureClass

            Dim oInputDataisValid As Boolean
            oInputDataisValid = App.KeyTable.ew(inputLayerClass, tablePath, Nothing)

            ' When the input check returns False, the result dialog is shown modally, 20 pixels up
            ' and left of the wizard, with tablePath as its text. The wizard then closes without
            ' building anything.
            If oInputDataisValid = False Then
                pfrmWaitingDialog.ResultLabel.Text = tablePath
                pfrmWaitingDialog.StartPosition = FormStartPosition.Manual
                pfrmWaitingDialog.Left = Me.Left - 20
                pfrmWaitingDialog.Top = Me.Top - 20
                pfrmWaitingDialog.Owner = Me.Owner
                pfrmWaitingDialog.ShowDialog()
                pfrmWaitingDialog.Dispose()

                Me.Close()
                Finalize()
                Exit Sub
            End If

            messageText = App.ResourceLoader.ane(155480)
            messageFlag = True
            App.DialogHelper.ShowMessage(messageText, toolName, messageFlag)

            Dim examineFeatureCount As Boolean
            ' The input layer's feature count is passed on together with 100. A False result shows
            ' the closing messages, disposes the waiting dialog and closes the wizard before any
            ' polygons are built.
            examineFeatureCount = App.KeyTable.gc(App.KeyTable.fc(100, inputLayerClass.FeatureCount(Nothing)))

            If examineFeatureCount = False Then
                resultMxApp = App.NativeMethods.ht(toolName)
                messageText = App.ResourceLoader.ane(54127)
                messageFlag = True
                App.DialogHelper.ShowMessage(messageText, toolName, messageFlag)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)

                pfrmWaitingDialog.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Every value derived above goes in here. A Nothing result is treated as failure in
            ' the Else branch.
            resultLayerClass = App.OutputBuilder.RegularPolygonsAroundPoints(inputLayerClass, resultLayerPath, polygonNum, polygonType, _
                                                    polygonSize, useField, fieldName, firstAngle)

            If Not resultLayerClass Is Nothing Then

                ' The result is added to the map that was taken from the document at the start of
                ' this handler.
                App.LayerLookup.AddFeatureClassToMap(resultLayerClass, ActMap)
                pfrmWaitingDialog.ResultLabel.Text = App.ResourceLoader.ane(137087)
                messageText = App.ResourceLoader.ane(54127)
                messageFlag = True
                App.DialogHelper.ShowMessage(messageText, toolName, messageFlag)
                messageText = App.ResourceLoader.ane(54036)
                extraText = ""
                messageFlag = False
                App.DialogHelper.ShowMessage(messageText, extraText, messageFlag)

            Else

                ' The text from the input check is preferred. A fixed resource message is used
                ' only when that text is still empty.
                If tablePath = String.Empty Then
                    pfrmWaitingDialog.ResultLabel.Text = App.ResourceLoader.ane(203690)
                Else
                    pfrmWaitingDialog.ResultLabel.Text = tablePath
                End If

                extraText = App.ResourceLoader.ane(54021)
                messageFlag = True
                App.DialogHelper.ShowMessage(extraText, toolName, messageFlag)
                extraText = App.ResourceLoader.ane(54036)
                messageText = ""
                messageFlag = False
                App.DialogHelper.ShowMessage(extraText, messageText, messageFlag)

            End If

            ' Both the success path and the failure path end here. The result dialog is shown
            ' modally at the wizard's position, and then the wizard closes.
            pfrmWaitingDialog.StartPosition = FormStartPosition.Manual
            pfrmWaitingDialog.Left = Me.Left
            pfrmWaitingDialog.Top = Me.Top
            pfrmWaitingDialog.Owner = Me.Owner
            pfrmWaitingDialog.ShowDialog()
            pfrmWaitingDialog.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim layerFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim layerGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim layerSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        ' The spatial reference is read through the IGeoDataset interface of the layer's feature
        ' class. Its units label the fixed-width box.
        layerFeatureClass = App.LayerLookup.GrabLayer(cmbLay.Text).FeatureClass
        layerGeoDataset = layerFeatureClass
        layerSpatialReference = layerGeoDataset.SpatialReference
        UnitsLabel.Text = App.NativeMethods.GetUnits(layerSpatialReference)

        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True

        Dim ii As Integer

        ' The list is cleared first, so selecting layers again still leaves exactly the three
        ' geometry types.
        Me.TypeCombo.Items.Clear()
        ii = Me.TypeCombo.Items.Add("ESRIGEOMETRYPOLYGON")
        ii = Me.TypeCombo.Items.Add("ESRIGEOMETRYMULTIPOLYGON")
        ii = Me.TypeCombo.Items.Add("ESRIGEOMETRYPOLYLINE")


        Me.TypeCombo.Visible = True
        Me.SidesTextBox.Visible = True
        Me.labSides.Visible = True
        Me.labType.Visible = True


        ' Fills the size-field list for the newly chosen layer, and runControl then gates Next
        ' with the new state.
        Me.fillField(Me.cmbLay.Text)

        runControl()


    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Const strName_Result As String = "RegularPolygons"

        ' The output location can only be chosen after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, _
                    App.ResourceLoader.ane(148))
            Exit Sub
        End If

        ' SelectOutputClass fills resultFileInfo on success. Otherwise the path is cleared so runControl keeps
        ' Next disabled.
        If App.AppContext.SelectOutputClass(strName_Result, resultFileInfo, Me) Then
            Me.txtResult.Text = resultFileInfo.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        runControl()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected, an output path is shown, and the side text is
    ''' numeric with an absolute rounded value from 3 to 100. For example, "-4" enables Next and
    ''' "2.4" does not, because it rounds to 2.
    ''' </summary>
    Private Sub runControl()

        If cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If Me.txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.SidesTextBox.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Not IsNumeric(Me.SidesTextBox.Text) Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            If Math.Abs(Math.Round(CDbl(SidesTextBox.Text))) < 3 Or Math.Abs(Math.Round(CDbl(SidesTextBox.Text))) > 100 Then
                WizardControl.CurrentPage.NextEnabled = False
                Exit Sub
            End If

        End If

        WizardControl.CurrentPage.NextEnabled = True


    End Sub

    Private Sub chkSize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SizeCheckBox.CheckedChanged
        ' Only one size input is visible at a time: the field list in field mode, or the width box
        ' otherwise.
        If SizeCheckBox.Checked Then
            Me.WidthUnitsCombo.Visible = True
            Me.WidthTextBox.Visible = False
        Else
            Me.WidthUnitsCombo.Visible = False
            Me.WidthTextBox.Visible = True
        End If

        change_label_page2()
    End Sub

    Private Sub txtWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WidthTextBox.KeyPress
        ' A True result from the filter marks the key as handled, so the character is not entered.
        e.Handled = App.NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthTextBox.TextChanged
        change_label_page2()

    End Sub

    Private Sub txtMargin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = App.NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)

    End Sub

    Private Sub txtMargin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        change_label_page2()

    End Sub


    Private Sub cmbArea_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        change_label_page2()

    End Sub

    Private Sub lstWidth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WidthUnitsCombo.SelectedIndexChanged
        change_label_page2()

    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the size input is usable. In field mode
    ''' that means a non-blank name that FindField locates, so it does not return -1. Otherwise the
    ''' width must be numeric and greater than 0, so "0" disables Finish and "2.5" enables it.
    ''' </summary>
    Private Sub change_label_page2()

        If cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim layerFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim layerInput As ESRI.ArcGIS.Carto.IFeatureLayer

        layerInput = App.LayerLookup.GrabLayer(cmbLay.Text)
        layerFeatureClass = layerInput.FeatureClass

        Dim polygonSizeValue As Double

        If SizeCheckBox.Checked = True Then
            Dim fieldName As String

            fieldName = WidthUnitsCombo.Text

            If Len(Trim(fieldName)) = 0 Then
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            If layerFeatureClass.FindField(fieldName) = -1 Then
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

        Else
            If IsNumeric(WidthTextBox.Text) Then
                polygonSizeValue = CDbl(WidthTextBox.Text)
                If polygonSizeValue > 0 Then
                Else
                    WizardControl.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub

            End If

        End If

        ' Restoring the help text and the normal colour also clears the red "already exists"
        ' message that Wizard1_FinishClick may have left.
        WizardControl.labDescription.Text = WizardControl.CurrentPage.HelpText

        WizardControl.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        WizardControl.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub txtMargin_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = App.NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)

    End Sub

    Private Sub txtMargin_TextChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        change_label_page2()

    End Sub


    ''' <summary>
    ''' Lists only the double, integer, single and small-integer fields of the named layer, so a
    ''' size field is always numeric. The list is cleared first to drop the fields of the previously
    ''' chosen layer.
    ''' </summary>
    Private Sub fillField(ByVal xlayerName As String)
        Dim layerFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim playerObject As IFeatureLayer = App.LayerLookup.GrabLayer(xlayerName)

        Dim aFeatureClass As IFeatureClass = playerObject.FeatureClass

        layerFields = aFeatureClass.Fields

        Dim aField As ESRI.ArcGIS.Geodatabase.IField = Nothing

        'access each field in the layer
        Dim iField As Integer

        Me.WidthUnitsCombo.Items.Clear()
        'fills fields in lists
        For iField = 0 To layerFields.FieldCount - 1
            'get the field from the list
            aField = layerFields.Field(iField)

            If aField.Type = esriFieldType.esriFieldTypeDouble Or _
                    aField.Type = esriFieldType.esriFieldTypeInteger Or _
                    aField.Type = esriFieldType.esriFieldTypeSingle Or _
                    aField.Type = esriFieldType.esriFieldTypeSmallInteger Then
                Dim ii As Integer
                ii = Me.WidthUnitsCombo.Items.Add(aField.Name)
            End If

        Next
    End Sub

    Private Sub txtSides_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SidesTextBox.KeyPress
        ' The side box uses the integer filter, while the width box uses the numeric one.
        e.Handled = App.NativeMethods.FilterIntegerKey(CType(sender, TextBox), e.KeyChar)
    End Sub

    Private Sub txtSides_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SidesTextBox.TextChanged
        ' Each edit of the side count reruns the Next check.
        runControl()
    End Sub
End Class
End Namespace
