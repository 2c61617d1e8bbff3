' Builds a wizard that generates grids of points inside the features of a layer the user picks,
' then adds the new feature class to the focus map. The constructor fills the layer list. Picking
' a layer loads its units, angle options and numeric field lists. The output dataset is chosen
' into pResult, which is the state the pages share. RefreshControls enables Next on page one only
' once a layer and an output exist, and RefreshItems enables Finish on page two only once spacing
' and angle inputs are valid. FinishClick reads the controls, replaces an existing output if
' asked, checks the input and the limit, calls CreatePointGrids and reports the outcome in a
' result form.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

'Tool to create a grid inside polygones

Namespace JalneVik
Public Class PointGridsInPolygonsWizard

    ''' <summary>
    ''' Output dataset descriptor filled by SelectOutputDataset in cmdResultShape_Click and read by
    ''' FinishClick for the full name, the replace flag and the location, base name and category.
    ''' Next stays disabled until txtResult holds a name, so pResult is filled before Finish can
    ''' run.
    ''' </summary>
    Private pResult As AppContext.DatasetNameInfo

    Public Sub New()
        ' DoEvents lets queued window messages be handled before the controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim LayerNames As New Collection
        ' The lookup result replaces the new Collection, so it can be Nothing and is checked
        ' below.
        LayerNames = LayerLookup.GetLayerNames(ResourceLoader.GetString(9171))
        Dim LayerCount As Integer
        ' A Nothing result and an empty result are both treated as having no usable layer: a
        ' message is shown and the form closes before any list is filled.
        If LayerNames Is Nothing Then
            Dim Answer As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If LayerNames.Count = 0 Then
            Dim Answer As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        LayerCount = LayerNames.Count
        ' VB Collection indices are 1-based, so three layers are read as items 1, 2 and 3.
        For i = 1 To LayerCount
            cmbLay.Items.Add(LayerNames(i))
        Next
        ' Both pages share one help text, and RefreshItems copies it back into the description
        ' label.
        PageOne.HelpText = ResourceLoader.GetString(303380)
        PageTwo.HelpText = PageOne.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button, passing the window handle as a
    ''' 32-bit integer.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Keys = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(303331))
        End If
    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(303331))
    End Sub
    ''' <summary>
    ''' Only a Yes answer closes the wizard. No leaves every control and pResult unchanged.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Msg As String = ResourceLoader.GetString(203355)
        Dim Buttons As Microsoft.VisualBasic.MsgBoxStyle = CType(Microsoft.VisualBasic.MsgBoxStyle.Question + Microsoft.VisualBasic.MsgBoxStyle.YesNo, Microsoft.VisualBasic.MsgBoxStyle)
        Dim Style As Microsoft.VisualBasic.MsgBoxResult = MsgBox(Msg, Buttons, ResourceLoader.GetString(203440))
        If Style = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Entering page two re-validates, so Finish reflects the current values rather than whatever
    ''' was set earlier.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If NextPage Is PageTwo Then
            RefreshItems()
        End If
    End Sub
    ''' <summary>
    ''' Runs the tool. Any exception in the Try block is reported in a message box and the status is
    ''' cleared, and the wizard stays open for another attempt.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pMxApp As IApplication
        pMxApp = AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pMxApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Try
            Dim Titel As String = Me.Text
            Dim lay As String = cmbLay.Text
            Dim LocationPath As String = pResult.fullName
            Dim checkGDB As Boolean = pResult.classReplace
            ' When the chosen output must be replaced, the old dataset is removed first. If that
            ' fails, the error appears in red in the description, the output name is cleared and
            ' the wizard stays open. RefreshItems later restores the normal colour.
            If checkGDB Then
                Dim replaced As Boolean = AppContext.ReplaceDataset(pResult.locationPath, pResult.baseName, pResult.locationCategory)
                If Not replaced Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & pResult.fullName & ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim pFLay As IFeatureLayer
            ' The layer is looked up by the display name shown in cmbLay.
            pFLay = LayerLookup.GetFeatureLayer(lay)

            Dim pFC As IFeatureClass = pFLay.FeatureClass
            Dim distanceField As String = String.Empty
            Dim useDistanceField As Boolean = SizeCheckBox.Checked
            Dim distance As Double
            ' With "Use field" checked the field name travels in distanceField and distance is 0;
            ' otherwise distanceField is empty and the typed spacing is used. CreatePointGrids gets
            ' only one of the two.
            If useDistanceField = True Then
                distanceField = WidthList.Text
                distance = 0
            Else
                distanceField = String.Empty
                ' RefreshItems enables Finish only for numeric spacing above zero, so here "12.5"
                ' becomes 12.5.
                distance = CDbl(WidthTextBox.Text)
            End If

            Dim angleOption As String = AngleOptionCombo.Text
            ' A blank angle option is treated as the fixed-angle option.
            If angleOption = "" Then
                angleOption = ResourceLoader.GetString(56010)
            End If
            ' For the third and fourth angle options no angle or field is read, so angle stays 0
            ' and angleField stays empty, and only angleOption tells CreatePointGrids which was
            ' chosen.
            Dim angle As Double = 0
            Dim angleField As String = ""
            If angleOption = ResourceLoader.GetString(56010) Then
                ' The numeric text is converted implicitly to Double, so the default "3" gives
                ' 3.0. Non-numeric text gives 0.
                If IsNumeric(AngleTextBox.Text) Then
                    angle = AngleTextBox.Text
                Else
                    angle = 0
                End If
            ElseIf angleOption = ResourceLoader.GetString(61216) Then
                ' A blank angle field, or one FindField cannot locate (-1), ends Finish with no
                ' message and leaves the wizard open.
                angleField = AngleFieldCombo.Text
                If Len(Trim(angleField)) = 0 Then Exit Sub
                If pFC.FindField(angleField) = -1 Then Exit Sub
            ElseIf angleOption = ResourceLoader.GetString(61237) Then
            ElseIf angleOption = ResourceLoader.GetString(61262) Then
            End If


            'begin to run tool
            Dim genstring As String = String.Empty
            ' One result form serves both the input-error report and the final outcome.
            Dim ErgebnisForm As New ResultLogoForm()
            ErgebnisForm.Text = Titel

            Dim ErrTitle As Object = Nothing
            ' CheckInput validates the feature class and fills genstring with its message. On
            ' failure that message is shown in the result form 20 pixels up and left of the
            ' wizard, and the wizard then closes.
            If Not KeyTable.CheckInput(pFC, genstring, ErrTitle) = True Then
                ErgebnisForm.ResultLabel.Text = genstring
                ErgebnisForm.StartPosition = FormStartPosition.Manual
                ErgebnisForm.Left = Me.Left - 20
                ErgebnisForm.Top = Me.Top - 20
                ErgebnisForm.Owner = Me.Owner
                Dim fa As DialogResult = ErgebnisForm.ShowDialog
                ErgebnisForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            ' A running status is set here, and each later exit path resets the status with an
            ' empty title.
            DialogHelper.SetStatus(ResourceLoader.GetString(155480), Titel, True)

            ' FeatureCount with Nothing counts all features. That count and 100 go to GetLimit,
            ' and if the result is over the limit a limit message is shown and the wizard closes
            ' without creating anything.
            If Not KeyTable.IsWithinLimit(KeyTable.GetLimit(100, pFC.FeatureCount(Nothing))) = True Then
                Dim Ein As Boolean = NativeMethods.ShowLimitMessage(Titel)
                DialogHelper.SetStatus(ResourceLoader.GetString(54127), Titel, True)
                DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
                ErgebnisForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' A Nothing result is treated as failure. Otherwise the new class is added to the
            ' focus map.
            Dim pResultFC As IFeatureClass = FeatureClassFactory.CreatePointGrids(pFC, LocationPath, distanceField, distance, angleOption, angle, angleField)
            If Not pResultFC Is Nothing Then
                LayerLookup.AddFeatureClassToMap(pResultFC, pMap)
                ErgebnisForm.ResultLabel.Text = ResourceLoader.GetString(137087)
                DialogHelper.SetStatus(ResourceLoader.GetString(54127), Titel, True)
                DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
            Else
                ' On failure, any text CheckInput left in genstring is preferred over the generic
                ' failure message.
                If genstring = String.Empty Then
                    ErgebnisForm.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    ErgebnisForm.ResultLabel.Text = genstring
                End If
                DialogHelper.SetStatus(ResourceLoader.GetString(54021), Titel, True)
                DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
            End If

            ' The result form opens at the wizard's position with the wizard's owner, so it stays
            ' above the host window. The wizard closes after the form is dismissed.
            ErgebnisForm.StartPosition = FormStartPosition.Manual
            ErgebnisForm.Left = Me.Left
            ErgebnisForm.Top = Me.Top
            ErgebnisForm.Owner = Me.Owner
            ErgebnisForm.ShowDialog()
            ErgebnisForm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' The status is cleared before the message so it does not stay in its running state.
            DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Reads the layer's spatial reference for the units label, reveals the output controls,
    ''' rebuilds the angle options with a fixed angle of 3 as the default, refills the numeric field
    ''' lists and then rechecks Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference

        pFeatLayer = LayerLookup.GetFeatureLayer(cmbLay.Text)

        pFeatClass = pFeatLayer.FeatureClass
        ' Assigning the feature class to an IGeoDataset variable queries that COM interface, which
        ' exposes the spatial reference.
        pGeoDataset = pFeatClass
        pSpatialRef = pGeoDataset.SpatialReference
        UnitsLabel.Text = NativeMethods.GetUnitsText(pSpatialRef)

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        Dim Index As Integer
        ' Clearing first keeps repeated layer selections from duplicating the four angle options.
        AngleOptionCombo.Items.Clear()
        Index = AngleOptionCombo.Items.Add(ResourceLoader.GetString(56010))
        Index = AngleOptionCombo.Items.Add(ResourceLoader.GetString(61216))
        Index = AngleOptionCombo.Items.Add(ResourceLoader.GetString(61237))
        AngleOptionCombo.Items.Add(ResourceLoader.GetString(61262))
        AngleOptionCombo.Text = ResourceLoader.GetString(56010)
        AngleTextBox.Text = "3"
        AngleOptionCombo.Visible = True

        Me.FillFieldslist(cmbLay.Text)

        RefreshControls()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output cannot be chosen before a layer, and the message explains this.
        If cmbLay.SelectedIndex < 0 Then
            Dim Answer As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ResourceLoader.GetString(205145), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim Filter As String = ResourceLoader.GetString(203880)
        ' A cancelled or failed selection clears the output name, which keeps Next disabled.
        If AppContext.SelectOutputDataset(Filter, pResult, Me) Then
            txtResult.Text = pResult.fullName
        Else
            txtResult.Text = String.Empty
        End If
        RefreshControls()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present. For example, a
    ''' chosen layer with no output leaves Next disabled.
    ''' </summary>
    Private Sub RefreshControls()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Shows either the numeric field list or the typed spacing box. FinishClick reads only the one
    ''' that matches the check box.
    ''' </summary>
    Private Sub SizeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SizeCheckBox.CheckedChanged
        Dim GetFieldsOption As Boolean = SizeCheckBox.Checked
        If GetFieldsOption Then
            WidthList.Visible = True
            WidthTextBox.Visible = False
        Else
            WidthList.Visible = False
            WidthTextBox.Visible = True
        End If
        RefreshItems()
    End Sub
    Private Sub WidthTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WidthTextBox.KeyPress
        Dim KeyChar As Char
        Dim myTextBoxControl As TextBox = CType(eventSender, TextBox)
        KeyChar = eventArgs.KeyChar
        ' FilterNumericKey decides whether the key is rejected, and setting Handled to True drops
        ' it.
        eventArgs.Handled = NativeMethods.FilterNumericKey(myTextBoxControl, KeyChar, False)
    End Sub
    Private Sub WidthTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WidthTextBox.TextChanged
        RefreshItems()
    End Sub
    Private Sub txtDistances_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyChar As Char
        Dim myTextBoxControl As TextBox = CType(eventSender, TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.FilterNumericKey(myTextBoxControl, KeyChar, False)
    End Sub
    Private Sub txtDistances_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        RefreshItems()
    End Sub
    Private Sub WidthList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WidthList.SelectedIndexChanged
        RefreshItems()
    End Sub
    Private Sub OptionList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        RefreshItems()
    End Sub
    ''' <summary>
    ''' Gates Finish on page two by checking spacing first and then the angle option, switching
    ''' Finish off at the first failed check. For example, with "Use field" unchecked, spacing "0"
    ''' is numeric but not above zero, so Finish stays off, while "25" passes. When every check
    ''' passes, the help text and default colour are restored, which clears any red replace error.
    ''' </summary>
    Private Sub RefreshItems()

        Dim Distances As Double
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim FieldChecked As Boolean

        ' With no layer selected, Finish is switched off before any layer lookup.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        pFeatLayer = LayerLookup.GetFeatureLayer(cmbLay.Text)
        pFeatClass = pFeatLayer.FeatureClass

        ' In field mode the field name must be non-blank and present in the feature class.
        If SizeCheckBox.Checked = True Then
            FieldChecked = True
            Dim FieldVal As String = WidthList.Text
            If Len(Trim(FieldVal)) = 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If pFeatClass.FindField(FieldVal) = -1 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            If IsNumeric(WidthTextBox.Text) = True Then
                Distances = CDbl(WidthTextBox.Text)
                If Distances > 0 Then
                Else
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        ' With a fixed angle, only numeric text enables Finish.
        If AngleOptionCombo.Text = ResourceLoader.GetString(56010) Then
            If IsNumeric(AngleTextBox.Text) = True Then
                MainWizard.CurrentPage.FinishEnabled = True
            Else
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        ElseIf AngleOptionCombo.Text = ResourceLoader.GetString(61216) Then
            Dim angleField As String = AngleFieldCombo.Text
            If Len(Trim(angleField)) = 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If pFeatClass.FindField(angleField) = -1 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            MainWizard.CurrentPage.FinishEnabled = True
        ElseIf AngleOptionCombo.Text = ResourceLoader.GetString(61237) Then
            MainWizard.CurrentPage.FinishEnabled = True
        ElseIf AngleOptionCombo.Text = ResourceLoader.GetString(61262) Then
            MainWizard.CurrentPage.FinishEnabled = True
        Else
            AngleOptionCombo.Text = ResourceLoader.GetString(56010)
            AngleTextBox.Text = "3"
            MainWizard.CurrentPage.FinishEnabled = True
        End If

        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub AngleTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyChar As Char
        Dim myTextBoxControl As TextBox = CType(eventSender, TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.FilterNumericKey(myTextBoxControl, KeyChar, False)
    End Sub
    Private Sub AngleTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        RefreshItems()
    End Sub
    ''' <summary>
    ''' Only Double, Integer, Single and SmallInteger fields are listed, and the same fields fill
    ''' both the spacing list and the angle field list. Both lists are cleared first, so switching
    ''' layers leaves no stale names.
    ''' </summary>
    Private Sub FillFieldslist(ByVal Featurelayer As String)

        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing

        pFeatLayer = LayerLookup.GetFeatureLayer(Featurelayer)
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatLayer.FeatureClass
        pFields = pFeatClass.Fields

        WidthList.Items.Clear()
        AngleFieldCombo.Items.Clear()
        For TrfWert As Integer = 0 To pFields.FieldCount - 1
            pField = pFields.Field(TrfWert)

            If pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble Or pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger Or pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle Or pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger Then
                WidthList.Items.Add(pField.Name)
                AngleFieldCombo.Items.Add(pField.Name)
            End If

        Next
    End Sub

    Private Sub AngleTextBox_KeyPress_1(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyChar As Char
        Dim myTextBoxControl As TextBox = CType(eventSender, TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.FilterIntegerKey(myTextBoxControl, KeyChar)
    End Sub
    Private Sub AngleTextBox_TextChanged_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        RefreshControls()
    End Sub
    ''' <summary>
    ''' The fixed-angle option shows the text box and the field option shows the field list, while
    ''' the other two options show neither. Unknown text falls back to the text box, and Finish is
    ''' then rechecked.
    ''' </summary>
    Private Sub AngleOptionCombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AngleOptionCombo.SelectedIndexChanged
        If AngleOptionCombo.Text = ResourceLoader.GetString(56010) Then
            AngleTextBox.Visible = True
            AngleFieldCombo.Visible = False
        ElseIf AngleOptionCombo.Text = ResourceLoader.GetString(61216) Then
            AngleTextBox.Visible = False
            AngleFieldCombo.Visible = True
        ElseIf AngleOptionCombo.Text = ResourceLoader.GetString(61237) Then
            AngleTextBox.Visible = False
            AngleFieldCombo.Visible = False
        ElseIf AngleOptionCombo.Text = ResourceLoader.GetString(61262) Then
            AngleTextBox.Visible = False
            AngleFieldCombo.Visible = False
        Else
            AngleTextBox.Visible = True
            AngleFieldCombo.Visible = False
        End If

        RefreshItems()
    End Sub
    ''' <summary>
    ''' A newly chosen angle field is checked again with FindField in RefreshItems.
    ''' </summary>
    Private Sub AngleFieldCombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AngleFieldCombo.SelectedIndexChanged
        RefreshItems()
    End Sub

End Class
End Namespace
