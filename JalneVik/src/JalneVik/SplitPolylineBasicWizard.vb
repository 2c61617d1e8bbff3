' A wizard that splits the polylines of a chosen map layer into a new feature class and adds that
' class to the focus map. The user picks a layer and an output class, then a split mode with its
' value, then a command for each numeric or string field. Some commands pair a field with a
' partner field, and the pairs are kept symmetric in the grid. FillFieldGrid runs only once both a
' layer and an output name exist, and it gates the Next button. On Finish the choices are turned
' into a method label, a value and two dictionaries, which go to
' App.FeatureClassBuilder.SplitPolylines. pFLayerpaired and the last clicked grid cell are the
' state shared between handlers.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports NorlaTro

Namespace JalneVik
Public Class SplitPolylineBasicWizard
    ''' <summary>
    ''' Output-class description filled by App.AppContext.SelectOutputClass in cmdResultShape_Click.
    ''' FinishClick reads its fullName, classReplace, locationPath, baseName and locationCategory,
    ''' so it must be set before Finish can run.
    ''' </summary>
    Dim pFLayerpaired As App.AppContext.DatasetNameInfo
    Dim blnShowOnce As Boolean

    ''' <summary>
    ''' Loads the layer names into cmbLay and sizes the grid for the display scale. With no layers
    ''' it shows a message and closes the form instead.
    ''' </summary>
    Public Sub New()
        blnShowOnce = False
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim pCol As New Collection
        pCol = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(9338))
        ' A Nothing result and an empty collection get the same message. Calling Close inside the
        ' constructor does not stop the constructor, so Exit Sub is what prevents the combo fill
        ' and the grid sizing.
        If pCol Is Nothing Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Close()
            Exit Sub
        End If
        If pCol.Count = 0 Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Close()
            Exit Sub
        End If
        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To pCol.Count
            cmbLay.Items.Add(pCol(i))
        Next
        ' Sizes are scaled by DisplayScale. For example, at 1.5 column 0 becomes 120 px, column 1
        ' becomes 255 px and each row is 27 px high.
        FieldGrid.Columns(0).Width = CInt(80 * App.SharedDefinitions.DisplayScale)
        FieldGrid.Columns(1).Width = CInt(170 * App.SharedDefinitions.DisplayScale)
        FieldGrid.RowTemplate.Height = CInt(18 * App.SharedDefinitions.DisplayScale)
        FieldGrid.ColumnHeadersHeight = CInt(20 * App.SharedDefinitions.DisplayScale)
        ' All three pages show the same help text. ValidateOptions and ValidateFieldMapping
        ' restore it into labDescription after an error.
        LayerPage.HelpText = App.ResourceLoader.ane(298419)
        FieldMappingPage.HelpText = LayerPage.HelpText
        OptionsPage.HelpText = LayerPage.HelpText
    End Sub

    Private Sub SplitPolylineBasicWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F1 opens the same help topic as the wizard's Help button.
            Case Windows.Forms.Keys.F1
                App.HelpNative.ShowHelp(Handle.ToInt32, "ET_GeoWizards.chm::/Polyline/PL_Split_by_other.htm")
                Exit Select
            Case Else
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim intHwnd As Integer
        intHwnd = Me.Handle.ToInt32
        App.HelpNative.ShowHelp(intHwnd, "ET_GeoWizards.chm::/Polyline/PL_Split_by_other.htm")
    End Sub
    ''' <summary>
    ''' Cancel asks for confirmation, and any answer but Yes leaves the wizard open with its state
    ''' unchanged.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim intResponse As Microsoft.VisualBasic.MsgBoxResult
        intResponse = MsgBox(rm.GetString("security_warning_cancelquestion"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, rm.GetString("security_warning_caption"))
        If Not intResponse = MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub
    ''' <summary>
    ''' When leaving a page, the wizard reruns the validation that belongs to it. OptionsPage runs
    ''' ValidateOptions and FieldMappingPage runs ValidateFieldMapping. Other pages run nothing.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        Select Case page Is OptionsPage
            Case True
                ValidateOptions()
            Case Else
                Select Case page Is FieldMappingPage
                    Case True
                        ValidateFieldMapping()
                    Case Else
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Collects everything the pages hold, deletes an existing target if it is to be replaced, and
    ''' runs two checks on the input class before splitting. It then adds the result to the focus
    ''' map and shows it in a result form. Any exception is caught, reported in a message box, and
    ''' leaves the wizard open.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim splitValue As Double

        Dim pMXDoc As IMxDocument
        Dim pApp As IApplication
        pApp = CType(App.AppContext.MxApplication, IApplication)
        pMXDoc = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap
        ' The map is captured before any work, so the new class goes to whichever map had focus
        ' when Finish was clicked.
        pMap = pMXDoc.FocusMap

        Try
            Dim formTitle As String
            formTitle = Me.Text
            Dim layerName As String
            layerName = cmbLay.Text

            Dim splitMethod As String
            splitMethod = String.Empty
            ' The split mode is passed on as its localized label text, together with a number.
            ' All-junctions passes 0. Vertices or segments pass the count, so "5" becomes 5.0.
            ' Length passes the distance under one of two labels, chosen by EqualOption. CDbl
            ' parses in the current culture, as ValidateOptions did.
            If AllOption.Checked = True Then
                splitMethod = rm.GetString("LayerDensity_density_by60_label")
                splitValue = 0
            ElseIf VerticesOption.Checked = True Then
                splitMethod = rm.GetString("LayerDensity_density_by58_label")
                splitValue = CDbl(VerticesTextBox.Text)
            ElseIf SegmentsOption.Checked = True Then
                splitMethod = rm.GetString("LayerDensity_density_by156_label")
                splitValue = CDbl(SegmentsTextBox.Text)
            ElseIf LengthOption.Checked = True Then
                If EqualOption.Checked = True Then
                    splitMethod = rm.GetString("LayerDensity_density_by160_label")
                Else
                    splitMethod = rm.GetString("LayerDensity_density_by162_label")
                End If
                splitValue = CDbl(LengthTextBox.Text)
            End If

            Dim outputName As String
            outputName = pFLayerpaired.fullName
            ' When the output replaces an existing class, that class is deleted first. If deletion
            ' fails, a red message is shown, the chosen output name is cleared and Finish returns,
            ' so the user stays in the wizard.
            If pFLayerpaired.classReplace Then
                If Not App.AppContext.DeleteExistingClass(pFLayerpaired.locationPath, pFLayerpaired.baseName, pFLayerpaired.locationCategory) Then
                    MainWizard.labDescription.Text = rm.GetString("security_warning_targetnotexists_start") + pFLayerpaired.fullName + rm.GetString("security_warning_targetlocation_end")
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim onlySelected As Boolean
            ' A layer without a selection disables the box but leaves it ticked.
            onlySelected = SelectionCheck.Checked And SelectionCheck.Enabled

            ' fieldPairs maps each field name to its command, with the partner field appended
            ' after a space. pairedCounts gets each partner name once. For example, with rows A
            ' (fixed value, partner B) and B (fixed value, partner A), row A adds A→"cmd B" and B
            ' to pairedCounts. Row B then finds B already in pairedCounts and is skipped, so each
            ' mutual pair is sent once.
            Dim fieldPairs As New Dictionary(Of String, String)
            Dim pairedCounts As New Dictionary(Of String, String)
            For i As Integer = 0 To FieldGrid.RowCount - 1 Step 1
                ' Both cells are read with ToString without a null check. FillFieldGrid fills
                ' columns 0 and 1 for every row it adds.
                Dim fieldName As String = FieldGrid.Rows(i).Cells(0).Value.ToString
                Dim fieldCommand As String = FieldGrid.Rows(i).Cells(1).Value.ToString

                ' Rows whose command cell is empty contribute nothing.
                If Len(fieldCommand) <> 0 Then
                    ' The partner cell is read only when the grid has a third column. A row with
                    ' an empty partner is sent with its command alone.
                    If FieldGrid.ColumnCount = 3 Then
                        Dim FLayerpairedcount As String = FieldGrid.Rows(i).Cells(2).Value.ToString
                        If Len(FLayerpairedcount) <> 0 Then
                            If pairedCounts.ContainsKey(fieldName) = False Then
                                fieldPairs.Add(fieldName, fieldCommand & " " & FLayerpairedcount)
                                If pairedCounts.ContainsKey(FLayerpairedcount) = False Then
                                    pairedCounts.Add(FLayerpairedcount, rm.GetString("SplitbyFields_inttablecount_label"))
                                End If

                            End If

                        Else
                            fieldPairs.Add(fieldName, fieldCommand)
                        End If

                    Else
                        fieldPairs.Add(fieldName, fieldCommand)
                    End If

                End If
            Next

            Dim checkMessage As String
            checkMessage = String.Empty
            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = formTitle
            Dim inputClass As IFeatureClass
            Dim inputLayer As IFeatureLayer
            inputLayer = App.LayerLookup.GrabLayer(layerName)
            inputClass = inputLayer.FeatureClass
            ' If this check does not return True, the text it left in checkMessage is shown in the
            ' result form, 20 px up and left of the wizard. The wizard then closes without
            ' splitting.
            If Not App.KeyTable.ew(inputClass, checkMessage, Nothing) = True Then
                resultForm.ResultLabel.Text = checkMessage
                resultForm.StartPosition = FormStartPosition.Manual
                resultForm.Left = Me.Left - 20
                resultForm.Top = Me.Top - 20
                resultForm.Owner = Me.Owner
                resultForm.ShowDialog()
                resultForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim stepReleased As Boolean
            App.DialogHelper.ShowMessage(rm.GetString("PolylineProcessing"), formTitle, True)

            ' The check is given KeyTable.fc of 100 and the full feature count. The selection is
            ' not considered here. On a False result the result form is disposed unseen and the
            ' wizard closes without splitting.
            If Not App.KeyTable.gc(App.KeyTable.fc(100, inputClass.FeatureCount(Nothing))) = True Then
                stepReleased = App.NativeMethods.ht(formTitle)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), formTitle, True)
                App.DialogHelper.ShowMessage(rm.GetString("progressbar_M_warning_label"), "", False)
                resultForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            Else

                Dim pOutputFeatureClass As IFeatureClass
                ' The layer's selection set is passed only when onlySelected is True, and
                ' otherwise Nothing is passed.
                pOutputFeatureClass = App.FeatureClassBuilder.SplitPolylines(inputClass, outputName, splitMethod, splitValue, fieldPairs, pairedCounts, If(onlySelected, CType(inputLayer, IFeatureSelection).SelectionSet, Nothing))
                ' On success the new class is added to the captured map. On a Nothing result,
                ' checkMessage still holds whatever the earlier check wrote. If that is empty, a
                ' generic no-features text is shown instead.
                If Not pOutputFeatureClass Is Nothing Then
                    App.LayerLookup.AddFeatureClassToMap(pOutputFeatureClass, pMap)
                    resultForm.ResultLabel.Text = rm.GetString("progressbar_featuresadded_caption")
                    App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), formTitle, True)
                    App.DialogHelper.ShowMessage(rm.GetString("progressbar_M_warning_label"), "", False)
                Else
                    If checkMessage = String.Empty Then
                        resultForm.ResultLabel.Text = rm.GetString("progressbar_nofeatures_warning")
                    Else
                        resultForm.ResultLabel.Text = checkMessage
                    End If
                    App.DialogHelper.ShowMessage(rm.GetString("progressbar_M_error_label"), formTitle, True)
                    App.DialogHelper.ShowMessage(rm.GetString("progressbar_M_warning_label"), "", False)
                End If

                ' The result form opens at the wizard's position with the wizard's owner.
                ' ShowDialog blocks until the user closes it, and only then are the form disposed
                ' and the wizard closed.
                resultForm.StartPosition = FormStartPosition.Manual
                resultForm.Left = Me.Left
                resultForm.Top = Me.Top
                resultForm.Owner = Me.Owner
                resultForm.ShowDialog()
                resultForm.Dispose()

                Me.Close()
                Me.Finalize()

            End If
        Catch ex As Exception
            ' Reached for exceptions such as a failed CDbl or an error inside SplitPolylines. The
            ' wizard is not closed, so the user can change the input and retry.
            App.DialogHelper.ShowMessage(rm.GetString("progressbar_M_warning_label"), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a layer is picked. It shows the units of the layer's spatial reference next to the
    ''' length box and enables the selection box only if the layer has selected features. It reveals
    ''' the output-class controls and rebuilds the field grid, which stays empty until an output
    ''' name is chosen.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim FeatureLayer As IFeatureLayer, pGeoDataSet As IGeoDataset, pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, sUnits As String, fc As IFeatureClass
        Dim layerName As String = cmbLay.Text
        FeatureLayer = App.LayerLookup.GrabLayer(layerName)
        cmbLay.Text = layerName
        fc = FeatureLayer.FeatureClass
        pGeoDataSet = CType(fc, IGeoDataset)
        pSpatialReference = pGeoDataSet.SpatialReference
        sUnits = App.NativeMethods.GetUnits(pSpatialReference)

        Dim pFLayers As IFeatureLayer
        pFLayers = FeatureLayer
        Dim pFeatSel As IFeatureSelection
        pFeatSel = CType(pFLayers, IFeatureSelection)
        Dim pSel As ISelectionSet
        pSel = pFeatSel.SelectionSet

        ' This is decided from the selection count when the layer is picked. A layer with 0
        ' selected features disables the box, so FinishClick treats it as unticked.
        SelectionCheck.Enabled = pSel.Count > 0

        UnitsLabel.Text = sUnits
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS2.Visible = True

        FillFieldGrid()

    End Sub
    ''' <summary>
    ''' A layer must be chosen first. On success the output name is shown in txtResult. On cancel
    ''' the box is cleared, so FillFieldGrid keeps Next disabled.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            Dim intResponse As Microsoft.VisualBasic.MsgBoxResult
            intResponse = MsgBox(rm.GetString("validate_select_layer_text"), MsgBoxStyle.OkOnly, rm.GetString("validate_select_layer_caption"))
            Exit Sub
        End If
        If App.AppContext.SelectOutputClass(rm.GetString("LayerDensity_Split_by_paired_label"), pFLayerpaired, Me) = True Then
            txtResult.Text = pFLayerpaired.fullName
        Else
            txtResult.Text = String.Empty
        End If
        FillFieldGrid()

    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult holds an output name. The grid
    ''' is rebuilt from scratch, which drops any commands chosen earlier. It gets one row per short
    ''' or long integer, single, double or string field, and each row starts at the none command.
    ''' </summary>
    Private Sub FillFieldGrid()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Not txtResult.Text = String.Empty Then
            Dim FeatureLayer As IFeatureLayer
            Dim layerName As String = cmbLay.Text
            FeatureLayer = App.LayerLookup.GrabLayer(layerName)
            cmbLay.Text = layerName

            Dim fc As IFeatureClass
            fc = FeatureLayer.FeatureClass
            Dim flds As IFields
            flds = fc.Fields

            Me.FieldGrid.Rows.Clear()
            Dim l As Integer
            l = 0
            ' l counts grid rows separately from the field index, because skipped field types add
            ' no row. For example, with fields OID, Shape, NAME and LEN, field 2 fills row 0 and
            ' field 3 fills row 1.
            For i As Integer = 0 To flds.FieldCount - 1 Step 1
                If flds.Field(i).Type = esriFieldType.esriFieldTypeInteger Or flds.Field(i).Type = esriFieldType.esriFieldTypeSmallInteger Or flds.Field(i).Type = esriFieldType.esriFieldTypeSingle Or flds.Field(i).Type = esriFieldType.esriFieldTypeDouble Or flds.Field(i).Type = esriFieldType.esriFieldTypeString Then
                    Dim ItN As Integer = Me.FieldGrid.Rows.Add()
                    Me.FieldGrid.Item(0, l).Value = flds.Field(i).Name
                    Me.FieldGrid.Item(1, l).Value = rm.GetString("LayerDensity_none_unknown_label")
                    l = l + 1
                End If

            Next i
            MainWizard.CurrentPage.NextEnabled = True
        Else
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Shows only the input that belongs to the chosen split mode. The length mode also shows the
    ''' units label and the equal-or-not group. ValidateOptions works out the mode from this
    ''' visibility, so it has to be called after the visibility is set.
    ''' </summary>
    Private Sub SplitOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllOption.Click, LengthOption.Click, SegmentsOption.Click, VerticesOption.Click
        Select Case sender.Equals(AllOption)
            Case True
                VerticesTextBox.Visible = False
                SegmentsTextBox.Visible = False
                LengthTextBox.Visible = False
                UnitsLabel.Visible = False
                OptionsGroup.Visible = False
            Case Else
                Select Case sender.Equals(VerticesOption)
                    Case True
                        VerticesTextBox.Visible = True
                        SegmentsTextBox.Visible = False
                        LengthTextBox.Visible = False
                        UnitsLabel.Visible = False
                        OptionsGroup.Visible = False
                    Case Else
                        Select Case sender.Equals(SegmentsOption)
                            Case True
                                VerticesTextBox.Visible = False
                                SegmentsTextBox.Visible = True
                                LengthTextBox.Visible = False
                                UnitsLabel.Visible = False
                                OptionsGroup.Visible = False
                            Case Else
                                Select Case sender.Equals(LengthOption)
                                    Case True
                                        VerticesTextBox.Visible = False
                                        SegmentsTextBox.Visible = False
                                        LengthTextBox.Visible = True
                                        UnitsLabel.Visible = True
                                        OptionsGroup.Visible = True
                                End Select
                        End Select

                End Select
        End Select
        ValidateOptions()
    End Sub
    ''' <summary>
    ''' The vertex and segment boxes share an integer key filter, which is what lets ValidateOptions
    ''' call CDbl on their text.
    ''' </summary>
    Private Sub VerticesTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VerticesTextBox.KeyPress, SegmentsTextBox.KeyPress
        Dim tx As TextBox = CType(sender, TextBox)
        e.Handled = App.NativeMethods.FilterIntegerKey(tx, e.KeyChar)

    End Sub
    ''' <summary>
    ''' Any edit in the three value boxes re-evaluates the Next button at once.
    ''' </summary>
    Private Sub SegmentsTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SegmentsTextBox.TextChanged, VerticesTextBox.TextChanged, LengthTextBox.TextChanged
        ValidateOptions()
    End Sub

    ''' <summary>
    ''' The split mode is read from which text box is visible, not from the radio buttons. In the
    ''' all-junctions mode no box is visible, so Next is enabled directly. An empty or zero value
    ''' keeps Next disabled, and so does a length that does not parse as a number in the current
    ''' culture.
    ''' </summary>
    Private Sub ValidateOptions()
        If VerticesTextBox.Visible = True Then
            If VerticesTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If


            ' A count that parses to zero, such as "0" or "00", keeps Next disabled. A nonzero
            ' count restores the help text.
            If CDbl(VerticesTextBox.Text) = 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                MainWizard.labDescription.ForeColor = SystemColors.ControlText
            End If


        ElseIf SegmentsTextBox.Visible = True Then

            If SegmentsTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            If CDbl(SegmentsTextBox.Text) = 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                MainWizard.labDescription.ForeColor = SystemColors.ControlText
            End If
        ElseIf LengthTextBox.Visible = True Then


            If LengthTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If


            Dim dLength As Double
            ' The length is parsed with TryParse. For example, "2.5" enables Next, while "0.0" or
            ' text that does not parse disables it.
            If Not Double.TryParse(LengthTextBox.Text, dLength) OrElse dLength = 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                MainWizard.labDescription.ForeColor = SystemColors.ControlText
            End If
        End If
        ' Reached when the visible box holds a nonzero value, or when no box is visible in the
        ' all-junctions mode.
        MainWizard.CurrentPage.NextEnabled = True
    End Sub
    Private Sub LengthTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LengthTextBox.KeyPress
        Dim tx As TextBox = CType(sender, TextBox)
        e.Handled = App.NativeMethods.FilterNumericKey(tx, e.KeyChar, False)

    End Sub
    ''' <summary>
    ''' The cell last clicked in FieldGrid. CellClick sets it, and the two list-box click handlers
    ''' read it to know which cell to write.
    ''' </summary>
    Private cellRowX, cellColumnX As Int32
    ''' <summary>
    ''' Clicks on the header row are ignored, and both pop-up lists are hidden first. A click in
    ''' column 1 shows the four commands for the field's kind. A click in column 2 lists partner
    ''' candidates, but only for the two paired commands. Column 0 opens nothing.
    ''' </summary>
    Private Sub FieldGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FieldGrid.CellClick
        If e.RowIndex = -1 Then Exit Sub

        cellColumnX = e.ColumnIndex
        cellRowX = e.RowIndex
        Dim cellText As String = String.Empty
        If Not (FieldGrid(cellColumnX, cellRowX).Value Is Nothing) Then cellText = FieldGrid(cellColumnX, cellRowX).Value.ToString
        ChoiceListBox.Visible = False
        OtherFieldsListBox.Visible = False
        If cellRowX > -1 Then
            ChoiceListBox.Visible = False
            If cellColumnX = 1 Then
                Dim cellRect As Drawing.Rectangle = FieldGrid.GetCellDisplayRectangle(cellColumnX, cellRowX, True)
                Dim fieldname As String = FieldGrid.Item(0, cellRowX).Value.ToString
                Dim fieldtype As String = App.LayerLookup.GetFieldValueKind((cmbLay.Text), fieldname)
                ' The list's top-left is the cell's rectangle plus the offsets of the grid,
                ' OptionsPage and MainWizard, and its width is the cell's width.
                Dim listLeft As Integer = Me.MainWizard.Left + Me.OptionsPage.Left + FieldGrid.Left + cellRect.Left
                Dim listTop As Integer = Me.MainWizard.Top + Me.OptionsPage.Top + FieldGrid.Top + cellRect.Top
                Dim getsize As Drawing.Size = FieldGrid.Item(cellColumnX, cellRowX).Size
                Dim listWidth As Integer = getsize.Width
                ' The two lists differ only in their second entry. Numeric fields get numericChoices
                ' and string fields get stringChoices.
                Dim stringChoices() As String = {rm.GetString("LayerDensity_none_unknown_label"), rm.GetString("LayerDensity_density_byvalues_label"), rm.GetString("LayerDensity_createsize_fixedvalue_label"), rm.GetString("LayerDensity_density_byMinValue_label")}
                Dim numericChoices() As String = {rm.GetString("LayerDensity_none_unknown_label"), rm.GetString("LayerDensity_density_byvalues2_label"), rm.GetString("LayerDensity_createsize_fixedvalue_label"), rm.GetString("LayerDensity_density_byMinValue_label")}
                ' A field kind matching neither label leaves the DataSource as it was.
                Select Case fieldtype
                    Case rm.GetString("getfieldtype_numeric_label")
                        Me.ChoiceListBox.DataSource = numericChoices
                    Case rm.GetString("getfieldtype_string_label")
                        Me.ChoiceListBox.DataSource = stringChoices
                End Select
                Dim listHeight As Integer
                ' More than five items gives 80, otherwise 15 per item. For the four commands that
                ' is 60, which becomes 75 px at DisplayScale 1.25.
                If Me.ChoiceListBox.Items.Count > 5 Then
                    listHeight = 80
                Else
                    listHeight = Me.ChoiceListBox.Items.Count * 15
                End If
                With Me.ChoiceListBox
                    .Location = New Drawing.Point(listLeft, listTop)
                    .Width = listWidth
                    .Height = CInt(listHeight * App.SharedDefinitions.DisplayScale)
                    ' Preselects the command the cell already holds.
                    .SelectedItem = cellText
                    .Visible = True
                End With

            ElseIf cellColumnX = 2 Then
                Dim cellRect1 As Drawing.Rectangle = FieldGrid.GetCellDisplayRectangle(cellColumnX, cellRowX, True)
                Dim FeatureClassField As String = FieldGrid.Item(0, cellRowX).Value.ToString
                Dim command As String = FieldGrid.Item(1, cellRowX).Value.ToString
                If command = rm.GetString("LayerDensity_createsize_fixedvalue_label") Or command = rm.GetString("LayerDensity_density_byMinValue_label") Then
                    Me.OtherFieldsListBox.Items.Clear()
                    For i As Integer = 0 To FieldGrid.Rows.Count - 1 Step 1
                        Dim FeatureClassField1 As String = FieldGrid.Item(0, i).Value.ToString
                        ' The row's own field is left out, so a field cannot be its own partner.
                        If Not i = cellRowX Then
                            Dim fieldtype As String = App.LayerLookup.GetFieldValueKind((cmbLay.Text), FeatureClassField1)
                            If fieldtype = rm.GetString("getfieldtype_numeric_label") Or fieldtype = rm.GetString("getfieldtype_string_label") Then
                                Dim r As Integer = Me.OtherFieldsListBox.Items.Add(FeatureClassField1)
                            End If
                        End If
                    Next
                    Dim listLeft As Integer = Me.MainWizard.Left + Me.OptionsPage.Left + FieldGrid.Left + cellRect1.Left
                    Dim listTop As Integer = Me.MainWizard.Top + Me.OptionsPage.Top + FieldGrid.Top + cellRect1.Top
                    Dim getsize As Drawing.Size = FieldGrid.Item(cellColumnX, cellRowX).Size
                    Dim listWidth As Integer = getsize.Width
                    Dim listHeight As Integer = 80


                    With Me.OtherFieldsListBox
                        .Location = New Drawing.Point(listLeft, listTop)
                        .Width = CInt(listWidth * App.SharedDefinitions.DisplayScale)
                        .Height = CInt(listHeight * App.SharedDefinitions.DisplayScale)
                        .SelectedItem = cellText
                        .Visible = True
                    End With
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Writes the picked command into the clicked cell and then rescans every row. Rows without a
    ''' paired command get their partner cleared. Column 2 is shown, and column 1 narrowed from 170
    ''' to 90 scaled, only while some row uses a paired command. ValidateFieldMapping then updates
    ''' Finish.
    ''' </summary>
    Private Sub ChoiceListBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChoiceListBox.Click
        FieldGrid(cellColumnX, cellRowX).Value = ChoiceListBox.Text
        ChoiceListBox.Visible = False
        Dim needsPartnerColumn As Boolean = False
        For i As Integer = 0 To FieldGrid.Rows.Count - 1 Step 1
            Dim value2 As String = FieldGrid.Item(1, i).Value.ToString
            If value2 = rm.GetString("LayerDensity_createsize_fixedvalue_label") Or value2 = rm.GetString("LayerDensity_density_byMinValue_label") Then
                needsPartnerColumn = True

            Else
                FieldGrid.Item(2, i).Value = String.Empty
            End If

        Next
        If needsPartnerColumn = True Then
            FieldGrid.Columns(1).Width = CInt(90 * App.SharedDefinitions.DisplayScale)
            FieldGrid.Columns(2).Width = CInt(80 * App.SharedDefinitions.DisplayScale)
            FieldGrid.Columns(2).Visible = True
        Else
            FieldGrid.Columns(1).Width = CInt(170 * App.SharedDefinitions.DisplayScale)
            FieldGrid.Columns(2).Width = CInt(80 * App.SharedDefinitions.DisplayScale)
            FieldGrid.Columns(2).Visible = False
        End If

        ValidateFieldMapping()
    End Sub
    ''' <summary>
    ''' Writes the picked partner and mirrors the pair. The partner's row gets the same command and
    ''' points back. For example, POP set to fixed value with partner AREA makes the AREA row fixed
    ''' value with partner POP, which is the symmetry ValidateFieldMapping demands.
    ''' </summary>
    Private Sub OtherFieldsListBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OtherFieldsListBox.Click
        FieldGrid(cellColumnX, cellRowX).Value = OtherFieldsListBox.Text
        OtherFieldsListBox.Visible = False
        Dim Innerfield As String = FieldGrid.Item(1, cellRowX).Value.ToString
        Dim Innerfield1 As String = FieldGrid.Item(0, cellRowX).Value.ToString
        Dim Innerfield2 As String = FieldGrid.Item(2, cellRowX).Value.ToString
        For i As Integer = 0 To FieldGrid.Rows.Count - 1 Step 1
            Dim field As String = FieldGrid.Item(0, i).Value.ToString
            If field = Innerfield2 Then
                FieldGrid.Item(1, i).Value = Innerfield
                FieldGrid.Item(2, i).Value = Innerfield1
            End If
        Next
        ValidateFieldMapping()
    End Sub
    ''' <summary>
    ''' The first loop checks that each row with a paired command has a partner row carrying the
    ''' same command and pointing back, and clears the partner of all other rows. A mismatch shows
    ''' the row name in red and disables Finish. The second loop rejects a paired row whose partner
    ''' is still empty. Finish is enabled only when both loops pass.
    ''' </summary>
    Private Sub ValidateFieldMapping()
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        For i As Integer = 0 To FieldGrid.Rows.Count - 1 Step 1
            Dim command As String = FieldGrid.Item(1, i).Value.ToString
            Dim rowFieldName As String = FieldGrid.Item(0, i).Value.ToString
            Dim pairedfield As String = String.Empty
            If command = rm.GetString("LayerDensity_createsize_fixedvalue_label") Or command = rm.GetString("LayerDensity_density_byMinValue_label") Then
                If Not (FieldGrid.Item(2, i).Value Is Nothing) Then pairedfield = FieldGrid.Item(2, i).Value.ToString
                For k As Integer = 0 To FieldGrid.Rows.Count - 1 Step 1
                    If Not k = i Then
                        Dim otherFieldName As String = FieldGrid.Item(0, k).Value.ToString
                        If otherFieldName = pairedfield Then
                            Dim otherCommand As String = FieldGrid.Item(1, k).Value.ToString
                            Dim otherPartner As String = FieldGrid.Item(2, k).Value.ToString
                            ' For example, if A and B are paired and B is later switched to none,
                            ' B's partner is cleared. A still points to B but the commands now
                            ' differ, so A is reported.
                            If Not otherCommand = command Or Not otherPartner = rowFieldName Then
                                MainWizard.labDescription.Text = rm.GetString("validatefieldselected1_label") + rowFieldName
                                MainWizard.labDescription.ForeColor = Color.Red
                                MainWizard.CurrentPage.FinishEnabled = False
                                Exit Sub
                            Else
                                MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                                MainWizard.labDescription.ForeColor = SystemColors.ControlText
                            End If
                        End If
                    End If
                Next


            Else
                FieldGrid.Item(2, i).Value = String.Empty

            End If
        Next
        ' A paired row with an empty partner matches no other row in the first loop, so it is
        ' caught only here.
        For i As Integer = 0 To FieldGrid.Rows.Count - 1 Step 1
            Dim command As String = FieldGrid.Item(1, i).Value.ToString
            If command = rm.GetString("LayerDensity_createsize_fixedvalue_label") Or command = rm.GetString("LayerDensity_density_byMinValue_label") Then
                Dim rowFieldName As String = FieldGrid.Item(0, i).Value.ToString
                Dim pairedfield As String = String.Empty
                If Not (FieldGrid.Item(2, i).Value Is Nothing) Then pairedfield = FieldGrid.Item(2, i).Value.ToString
                If pairedfield = String.Empty Then
                    MainWizard.CurrentPage.FinishEnabled = False
                    MainWizard.labDescription.Text = rm.GetString("validatefieldselected1_label") + rowFieldName
                    MainWizard.labDescription.ForeColor = Color.Red
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        Next
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub


End Class
End Namespace
