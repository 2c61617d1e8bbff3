' Runs a multi-page wizard that collects an input line layer, a second layer, an output dataset,
' an optional search tolerance and per-field options, then passes them to
' FeatureClassBuilder.MakeFixedSplitPolyline and adds any result to the focus map. The layer page
' fills the field grid from the input layer's fields. The tolerance page shows its distance box
' only when the second layer holds points. The field page lets each row take an option, and some
' options pair the row with another field. The grid click handler records the clicked cell in mCol
' and mRow, and the two list-box click handlers write their choices back to that cell. The three
' checkNextEnable methods set the wizard's Next and Finish flags and are re-run after every edit
' and before each page change.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Form class for the wizard; its controls come from InitializeComponent, and the fields below
''' carry state between event handlers.
''' </summary>
Public Class SplitPolylineWizard
    ''' <summary>
    ''' Output dataset description. It is passed to the save dialog and read back afterwards:
    ''' fullName is shown in txtResult and used as the output name, and classReplace triggers an
    ''' existence check in the finish step.
    ''' </summary>
    Dim locGxDatasetNEW As AppContext.DatasetNameInfo
    Dim bloc_Classreplace As Boolean
    ''' <summary>
    ''' Column and row of the grid cell last clicked. Both list-box click handlers write into this
    ''' cell, so they depend on FieldGrid_CellClick having run first.
    ''' </summary>
    Dim mCol As Integer
    Dim mRow As Integer

    ''' <summary>
    ''' Fills the input layer combo from the layer list. If there are no layers, it shows a message
    ''' and closes before any sizing is done.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        bloc_Classreplace = False
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i As Integer

        Dim vCollection As New Collection
        vCollection = LayerLookup.gMakeLayerList(ResourceLoader.GetString(9338))
        ' A missing list and an empty list are handled the same way: a message, then Close, with
        ' no items added.
        If vCollection Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), , ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If vCollection.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), , ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For i = 1 To vCollection.Count
            LayerComboBox.Items.Add(vCollection.Item(i))
        Next

        ' Sizes are multiplied by the display scale and rounded with CInt, so at a scale of 1.25
        ' the first column is 100 pixels wide and the second 213 (212.5 rounds to the even
        ' number).
        FieldGrid.Columns(0).Width = CInt(80 * SharedDefinitions.DisplayScale)
        FieldGrid.Columns(1).Width = CInt(170 * SharedDefinitions.DisplayScale)
        FieldGrid.RowTemplate.Height = CInt(18 * SharedDefinitions.DisplayScale)
        FieldGrid.ColumnHeadersHeight = CInt(20 * SharedDefinitions.DisplayScale)

        ' All three pages share one help text. The validation routines restore it into
        ' labDescription when they clear an error.
        LayerPage.HelpText = ResourceLoader.GetString(299286)
        Me.FieldsPage.HelpText = LayerPage.HelpText
        Me.TolerancePage.HelpText = LayerPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button; other keys are ignored here.
    ''' </summary>
    Private Sub SetF1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(299235))
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(299235))
    End Sub
    ''' <summary>
    ''' Cancel closes the form only after the user answers Yes; No leaves the wizard where it was.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Meldung As MsgBoxResult
        Meldung = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
        If Meldung = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Re-runs the enable check that matches the page being entered, so its Next or Finish state
    ''' reflects the current control values.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If NextPage Is TolerancePage Then
            Call checkNextEnablePage2()
        ElseIf NextPage Is FieldsPage Then
            Call checkNextEnableFlexGrid()
        End If
    End Sub
    ''' <summary>
    ''' Finish reads the controls, checks the output target, builds the field mapping, checks the
    ''' two inputs with IntersectFC and the feature-count limit, then runs the builder. Every path
    ''' that reaches a result closes the wizard, while an exception only shows a message.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim mxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pFocusMap As ESRI.ArcGIS.Carto.IMap = mxDoc.FocusMap


        Dim i As Integer
        Try
            Dim sTitle As String
            Dim sLayerString1 As String
            Dim sLayerString2 As String
            Dim dSearchTolerance As Double
            Dim sFullname As String
            Dim bLimit As Boolean

            Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

            Dim pInFeatureLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pInFC1 As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pInFeatureLayer2 As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pInFC2 As ESRI.ArcGIS.Geodatabase.IFeatureClass

            sTitle = Me.Text
            sLayerString1 = Me.LayerComboBox.Text
            sLayerString2 = Me.TargetLayerComboBox.Text
            'Searchtolerance
            If IsNumeric(Me.ToleranceTextBox.Text) = True Then
                dSearchTolerance = System.Convert.ToDouble(Me.ToleranceTextBox.Text)
            Else
                dSearchTolerance = 0
            End If

            sFullname = locGxDatasetNEW.fullName
            ' When the output is meant to replace an existing dataset, that dataset must still
            ' exist. If it does not, the error goes to the description label in red, txtResult is
            ' cleared and Finish stops with the wizard still open.
            If locGxDatasetNEW.classReplace = True Then
                If AppContext.gFileExists(locGxDatasetNEW.locationPath, locGxDatasetNEW.baseName, locGxDatasetNEW.locationCategory) = False Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & locGxDatasetNEW.fullName & ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            'Mapping of Inputfield <> to Outputfield
            Dim pFieldsCol As New Dictionary(Of String, String)
            Dim pFieldsTyp As New Dictionary(Of String, String)
            For i = 0 To Me.FieldGrid.RowCount - 1
                Dim sInField As String
                Dim sOutField As String

                sInField = Me.FieldGrid.Rows(i).Cells(0).Value.ToString
                sOutField = Me.FieldGrid.Rows(i).Cells(1).Value.ToString
                If Not Len(sOutField) = 0 Then
                    If Me.FieldGrid.ColumnCount = 3 Then
                        Dim sValue As String = Me.FieldGrid.Rows(i).Cells(2).Value.ToString
                        If Not Len(sValue) = 0 Then
                            If pFieldsTyp.ContainsKey(sInField) = False Then
                                pFieldsCol.Add(sInField, sOutField & ResourceLoader.GetString(63065) & sValue)
                                If pFieldsTyp.ContainsKey(sValue) = False Then
                                    pFieldsTyp.Add(sValue, ResourceLoader.GetString(291698))
                                End If
                            End If
                        Else
                            ' A row with a pairing column but no partner is mapped by its option
                            ' alone.
                            pFieldsCol.Add(sInField, sOutField)
                        End If
                    Else
                        pFieldsCol.Add(sInField, sOutField)
                    End If
                End If
            Next

            ' The result form is created up front so that each exit path below can show or dispose
            ' it.
            Dim pmResult As New ResultLogoForm

            Dim sResult As String = String.Empty


            pmResult.Text = sTitle
            pOutFC = Nothing

            ' Layers are found by the display text of the two combos, so the names in the combos
            ' must match the layer names LayerLookup searches.
            pInFeatureLayer1 = LayerLookup.getFeaturelayer(sLayerString1) 'Input
            pInFC1 = pInFeatureLayer1.FeatureClass
            pInFeatureLayer2 = LayerLookup.getFeaturelayer(sLayerString2)
            pInFC2 = pInFeatureLayer2.FeatureClass

            ' sResult is passed to IntersectFC and shown if the check fails. In that case the
            ' result form appears 20 pixels up and left of the wizard, and the wizard closes
            ' without creating output.
            If KeyTable.IntersectFC(pInFC1, sResult, pInFC2) = False Then
                pmResult.ResultLabel.Text = sResult
                pmResult.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                pmResult.Left = Me.Left - 20
                pmResult.Top = Me.Top - 20
                pmResult.Owner = Me.Owner
                pmResult.ShowDialog()
                pmResult.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            DialogHelper.UpdateMessages(ResourceLoader.GetString(155480), sTitle, True)

            ' Each input's total feature count (FeatureCount with no filter) goes through
            ' LimitCheck and IsWithinLimit. If either count fails, a notice is shown and the
            ' wizard closes without running the builder.
            If Not KeyTable.IsWithinLimit(KeyTable.LimitCheck(100, pInFC1.FeatureCount(Nothing))) Or Not KeyTable.IsWithinLimit(KeyTable.LimitCheck(100, pInFC2.FeatureCount(Nothing))) Then
                bLimit = NativeMethods.ShowLimitNotice(sTitle)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
                pmResult.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' The builder returns Nothing on failure. Only a non-Nothing class is added to the
            ' focus map.
            pOutFC = FeatureClassBuilder.MakeFixedSplitPolyline(pInFC1, pInFC2, sFullname, dSearchTolerance, pFieldsCol, pFieldsTyp)
            If Not pOutFC Is Nothing Then
                LayerLookup.gAddToMap(pOutFC, pFocusMap)
                pmResult.ResultLabel.Text = ResourceLoader.GetString(137087)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
            Else
                ' When the builder fails and sResult holds no text, a generic failure message is
                ' shown instead.
                If sResult = String.Empty Then
                    pmResult.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    pmResult.ResultLabel.Text = sResult
                End If
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54021), sTitle, True)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
            End If

            ' The result form opens modally at the wizard's own position with the same owner. The
            ' wizard closes only after the user dismisses it.
            pmResult.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            pmResult.Left = Me.Left
            pmResult.Top = Me.Top
            pmResult.Owner = Me.Owner
            Dim dr As System.Windows.Forms.DialogResult
            dr = pmResult.ShowDialog
            pmResult.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception from the steps above ends here. The wizard stays open and the
            ' exception text is shown in a critical message box.
            DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub


    ''' <summary>
    ''' Choosing an input layer reveals the output controls and refills the second combo with every
    ''' listed layer except the one just chosen, so the same layer cannot be used for both. Clearing
    ''' the combo first stops items from piling up across selections.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.LayerPromptLabel.Visible = True
        Dim i As Integer

        Dim vCollection As New Collection

        'Add to the second combobox the available layers (not containing first selected (input layer))
        TargetLayerComboBox.Items.Clear()
        vCollection = LayerLookup.gMakeLayerList(ResourceLoader.GetString(111004))
        If vCollection Is Nothing Then
            Dim msgResult As MsgBoxResult

            msgResult = MsgBox(ResourceLoader.GetString(203921), , ResourceLoader.GetString(203980))
            Me.Close()
            ' Jumping to resume_up skips checkNextEnablePage1 after the form has been asked to
            ' close.
            GoTo resume_up
        End If
        If vCollection.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), , ResourceLoader.GetString(203980))
            Me.Close()
            GoTo resume_up
        End If
        For i = 1 To vCollection.Count
            ' Layers are compared by their text, so a layer named like the input layer is also
            ' left out.
            If vCollection.Item(i).ToString <> LayerComboBox.Text Then
                TargetLayerComboBox.Items.Add(vCollection.Item(i))
            End If
        Next
        Call checkNextEnablePage1()
resume_up:
    End Sub
    ''' <summary>
    ''' The output dataset can be picked only after an input layer is selected. A cancelled or
    ''' failed save dialog clears txtResult, and checkNextEnablePage1 then keeps Next disabled.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim l As Boolean
        Dim sFrameString As String

        ''Check if the Inputlayer is selected
        If Me.LayerComboBox.SelectedIndex < 0 Then
            Dim Meldung As MsgBoxResult
            Meldung = MsgBox(ResourceLoader.GetString(205145), , ResourceLoader.GetString(148))
            Exit Sub
        End If

        sFrameString = ResourceLoader.GetString(203880)
        l = AppContext.SaveSingleFC_Dialogbox(sFrameString, locGxDatasetNEW, Me)

        If l = True Then
            Me.txtResult.Text = locGxDatasetNEW.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Call checkNextEnablePage1()
    End Sub
    ''' <summary>
    ''' Keeps Next disabled until both an input layer and an output name exist. The grid is then
    ''' rebuilt from the input layer's fields on every call, so options chosen earlier are
    ''' discarded.
    ''' </summary>
    Private Sub checkNextEnablePage1()
        ''Check if the Inputlayer is selected
        Dim i As Integer
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields

        If Me.LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        'Check if the Result layer is selected
        If Me.txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        pFeatureLayer = LayerLookup.getFeaturelayer(Me.LayerComboBox.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        pFields = pFeatureClass.Fields
        Me.FieldGrid.Rows.Clear()
        Dim l As Integer = 0
        For i = 0 To pFields.FieldCount - 1
            ' Only double, integer, single, small-integer and string fields get a row; fields of
            ' all other types cannot be mapped.
            If pFields.Field(i).Type = esriFieldType.esriFieldTypeDouble Or pFields.Field(i).Type = esriFieldType.esriFieldTypeInteger Or pFields.Field(i).Type = esriFieldType.esriFieldTypeSingle Or pFields.Field(i).Type = esriFieldType.esriFieldTypeSmallInteger Or pFields.Field(i).Type = esriFieldType.esriFieldTypeString Then
                Dim _Row As Integer
                _Row = FieldGrid.Rows.Add()


                ' The grid was just cleared, so the counter l always equals the index of the row
                ' added above. Each row starts with the same default option.
                FieldGrid.Item(0, l).Value = pFields.Field(i).Name
                FieldGrid.Item(1, l).Value = ResourceLoader.GetString(54756)
                l += 1
            End If
        Next


        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' The tolerance box, its label and the units label are shown only when the second layer holds
    ''' points, and the units come from that layer's spatial reference. For any other geometry the
    ''' box is hidden and emptied, so the finish step uses a tolerance of 0.
    ''' </summary>
    Private Sub TargetLayerComboBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TargetLayerComboBox.SelectedIndexChanged
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim sUnits As String

        pFeatureLayer = LayerLookup.getFeaturelayer(TargetLayerComboBox.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        If pFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
            pGeoDataset = CType(pFeatureClass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
            pSpatialReference = pGeoDataset.SpatialReference
            sUnits = NativeMethods.GetUnitsName(pSpatialReference)
            ToleranceLabel.Visible = True
            ToleranceTextBox.Visible = True
            UnitsLabel.Visible = True
            UnitsLabel.Text = sUnits
        Else
            ToleranceLabel.Visible = False
            ToleranceTextBox.Visible = False
            ToleranceTextBox.Text = String.Empty
            UnitsLabel.Visible = False
        End If
        Call checkNextEnablePage2()
    End Sub

    ''' <summary>
    ''' Writes the chosen option into the clicked cell, then scans all rows. Any row whose option is
    ''' not one of the two pairing options has its partner cell cleared.
    ''' </summary>
    Private Sub OptionsListBox_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionsListBox.Click
        FieldGrid.Item(mCol, mRow).Value = OptionsListBox.Text
        OptionsListBox.Visible = False

        Dim bDistance As Boolean = False
        Dim k As Integer
        For k = 0 To FieldGrid.Rows.Count - 1
            Dim sFieldType As String


            sFieldType = FieldGrid.Item(1, k).Value.ToString
            If sFieldType = ResourceLoader.GetString(186611) Or sFieldType = ResourceLoader.GetString(115611) Then
                bDistance = True
            Else
                FieldGrid.Item(2, k).Value = String.Empty

            End If
        Next
        ' If any row uses a pairing option, the partner column is shown and column 1 narrows from
        ' 170 to 90, so 90 + 80 still equals the unpaired width of 170.
        If bDistance = True Then
            FieldGrid.Columns(1).Width = CInt(SharedDefinitions.DisplayScale * 90)
            FieldGrid.Columns(2).Width = CInt(SharedDefinitions.DisplayScale * 80)
            FieldGrid.Columns(2).Visible = True
        Else
            FieldGrid.Columns(1).Width = CInt(SharedDefinitions.DisplayScale * 170)
            FieldGrid.Columns(2).Width = CInt(SharedDefinitions.DisplayScale * 80)
            FieldGrid.Columns(2).Visible = False
        End If

        checkNextEnableFlexGrid()

    End Sub
    ''' <summary>
    ''' First pass: each paired row's partner row must carry the same option and name this row as
    ''' its partner. For example, if row A has option X and partner B, row B must also have option X
    ''' and partner A. Otherwise an error is shown for A in red and Finish is disabled. A partner
    ''' name that matches no row raises no error here. Second pass: a paired row with no partner
    ''' also disables Finish. Finish is enabled only when both passes succeed.
    ''' </summary>
    Private Sub checkNextEnableFlexGrid()
        ' Resets the description to the page help before checking, so an earlier error does not
        ' remain once it is resolved.
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        Dim j As Integer
        For j = 0 To FieldGrid.Rows.Count - 1

            Dim sInFieldType As String
            Dim sOutField As String
            Dim sInField As String
            sInFieldType = FieldGrid.Rows(j).Cells(1).Value.ToString
            sInField = FieldGrid.Rows(j).Cells(0).Value.ToString
            sOutField = String.Empty

            If sInFieldType = ResourceLoader.GetString(186611) Or sInFieldType = ResourceLoader.GetString(115611) Then
                If Not FieldGrid.Rows(j).Cells(2).Value Is Nothing Then
                    sOutField = FieldGrid.Rows(j).Cells(2).Value.ToString
                End If
                Dim k As Integer
                For k = 0 To FieldGrid.Rows.Count - 1
                    If Not k = j Then
                        Dim sNewInField As String = FieldGrid.Rows(k).Cells(0).Value.ToString
                        If sNewInField = sOutField Then
                            Dim sNewInFieldType As String = FieldGrid.Rows(k).Cells(1).Value.ToString
                            Dim sNewOutField As String = FieldGrid.Rows(k).Cells(2).Value.ToString
                            If Not (sNewInFieldType = sInFieldType) Or Not (sNewOutField = sInField) Then
                                MainWizard.labDescription.Text = ResourceLoader.GetString(291707) & sInField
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
                ' Rows without a pairing option have their partner cleared, so stale partners are
                ' not carried into the finish step.
                FieldGrid.Rows(j).Cells(2).Value = String.Empty
            End If
        Next
        Dim l As Integer
        For l = 0 To FieldGrid.Rows.Count - 1
            Dim sInFieldType As String
            sInFieldType = FieldGrid.Rows(l).Cells(1).Value.ToString
            If sInFieldType = ResourceLoader.GetString(186611) Or sInFieldType = ResourceLoader.GetString(115611) Then
                Dim sInField As String
                Dim sOutField As String
                sInField = FieldGrid.Rows(l).Cells(0).Value.ToString
                sOutField = String.Empty
                If Not FieldGrid.Rows(l).Cells(2).Value Is Nothing Then
                    sOutField = FieldGrid.Rows(l).Cells(2).Value.ToString
                End If
                If sOutField = String.Empty Then
                    MainWizard.CurrentPage.FinishEnabled = False
                    MainWizard.labDescription.Text = ResourceLoader.GetString(291707) & sInField
                    MainWizard.labDescription.ForeColor = Color.Red
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        Next
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    ''' <summary>
    ''' Opens a drop-down list over the clicked cell. Column 1 offers options, and column 2 offers
    ''' partner fields for paired rows. Header clicks (row index -1) are ignored, and any exception
    ''' is swallowed, so a failure just leaves no list visible.
    ''' </summary>
    Private Sub FieldGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FieldGrid.CellClick
        Try

            Dim mRectangle As Rectangle

            If e.RowIndex = -1 Then Exit Sub


            mCol = e.ColumnIndex
            mRow = e.RowIndex

            Dim cellText As String
            cellText = FieldGrid.Item(mCol, mRow).Value.ToString

            Dim listHeight As Integer
            Dim listWidth As Integer
            Dim x As Integer, y As Integer


            OptionsListBox.Visible = False
            FieldsListBox.Visible = False

            If mRow > -1 Then

                Dim sOption As String
                Dim sField As String
                Dim sLayer As String

                Dim rowOption As String
                Dim otherField As String
                Dim a(3) As String
                Dim b(3) As String

                OptionsListBox.Visible = False
                If mCol = 1 Then
                    mRectangle = FieldGrid.GetCellDisplayRectangle(mCol, mRow, True)

                    sField = FieldGrid.Item(0, mRow).Value.ToString
                    sLayer = LayerComboBox.Text
                    sOption = LayerLookup.displaysOptions(sLayer, sField)
                    ' The screen point is the sum of the wizard, page, grid and cell-rectangle
                    ' offsets. The list is as wide as the cell.
                    x = MainWizard.Left + TolerancePage.Left + FieldGrid.Left + mRectangle.Left
                    y = MainWizard.Top + TolerancePage.Top + FieldGrid.Top + mRectangle.Top
                    Dim cellSize As Size = FieldGrid.Item(mCol, mRow).Size
                    listWidth = cellSize.Width

                    a(0) = ResourceLoader.GetString(54756)
                    a(1) = ResourceLoader.GetString(60667)
                    a(2) = ResourceLoader.GetString(186611)
                    a(3) = ResourceLoader.GetString(115611)
                    b(0) = ResourceLoader.GetString(54756)
                    b(1) = ResourceLoader.GetString(60646)
                    b(2) = ResourceLoader.GetString(186611)
                    b(3) = ResourceLoader.GetString(115611)

                    ' The option set depends on what displaysOptions returns for the field: one
                    ' value selects b, another selects a. Any other value leaves the previous
                    ' DataSource in place.
                    If sOption = ResourceLoader.GetString(129895) Then
                        OptionsListBox.DataSource = b
                    ElseIf sOption = ResourceLoader.GetString(129902) Then
                        OptionsListBox.DataSource = a
                    End If
                    ' More than five items get a fixed height of 80; otherwise each item gets 15.
                    ' Each array has four items, giving 4 × 15 = 60 before scaling.
                    If OptionsListBox.Items.Count > 5 Then
                        listHeight = 80
                    Else
                        listHeight = OptionsListBox.Items.Count * 15
                    End If
                    OptionsListBox.Location = New System.Drawing.Point(x, y)

                    OptionsListBox.Width = listWidth
                    OptionsListBox.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                    OptionsListBox.SelectedItem = cellText
                    OptionsListBox.Visible = True
                ElseIf mCol = 2 Then
                    mRectangle = FieldGrid.GetCellDisplayRectangle(mCol, mRow, True)

                    sField = FieldGrid.Item(0, mRow).Value.ToString
                    rowOption = FieldGrid.Item(1, mRow).Value.ToString


                    ' Partner choices are offered only on rows with a pairing option. The list
                    ' holds every other row's field whose displaysOptions result is one of the two
                    ' values.
                    If rowOption = ResourceLoader.GetString(186611) Or rowOption = ResourceLoader.GetString(115611) Then
                        FieldsListBox.Items.Clear()
                        Dim iRow As Integer
                        For iRow = 0 To FieldGrid.Rows.Count - 1
                            otherField = FieldGrid.Item(0, iRow).Value.ToString
                            If iRow <> mRow Then
                                sLayer = LayerComboBox.Text
                                sOption = LayerLookup.displaysOptions(sLayer, otherField)
                                If sOption = ResourceLoader.GetString(129895) Or sOption = ResourceLoader.GetString(129902) Then 'Numeric fields
                                    Dim p As Integer = FieldsListBox.Items.Add(otherField)
                                End If
                            End If
                        Next
                        x = MainWizard.Left + TolerancePage.Left + FieldGrid.Left + mRectangle.Left
                        y = MainWizard.Top + TolerancePage.Top + FieldGrid.Top + mRectangle.Top
                        Dim cellSize As Size = FieldGrid.Item(mCol, mRow).Size
                        listWidth = cellSize.Width
                        listHeight = 80
                        FieldsListBox.Location = New System.Drawing.Point(x, y)
                        FieldsListBox.Width = listWidth
                        FieldsListBox.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                        FieldsListBox.SelectedItem = cellText
                        FieldsListBox.Visible = True

                    End If

                End If

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the chosen partner into the clicked row. It then finds the partner's row, copies this
    ''' row's option into it and points its partner cell back here, making the pair symmetric as
    ''' checkNextEnableFlexGrid requires. For example, choosing B for row A with option X gives row
    ''' B option X and partner A.
    ''' </summary>
    Private Sub FieldsListBox_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldsListBox.Click
        FieldGrid.Item(mCol, mRow).Value = FieldsListBox.Text
        FieldsListBox.Visible = False

        Dim i As Integer

        Dim sField As String
        Dim sFieldType As String
        Dim sFieldDescription As String

        sFieldDescription = FieldGrid.Item(0, mRow).Value.ToString
        sFieldType = FieldGrid.Item(1, mRow).Value.ToString
        sField = FieldGrid.Item(2, mRow).Value.ToString

        'Give the paired field the same type and point it back to this field
        For i = 0 To FieldGrid.Rows.Count - 1
            Dim sFieldName As String

            sFieldName = FieldGrid.Item(0, i).Value.ToString
            If sFieldName = sField Then
                FieldGrid.Item(1, i).Value = sFieldType
                FieldGrid.Item(2, i).Value = sFieldDescription
            End If
        Next

        checkNextEnableFlexGrid()
    End Sub

    ''' <summary>
    ''' ValidateEntry's result becomes Handled, so a True result stops the key from being entered
    ''' into the box.
    ''' </summary>
    Private Sub ToleranceTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim KeyAscii As Char
        Dim senderTextbox As TextBox = DirectCast(eventSender, TextBox)
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.ValidateEntry(senderTextbox, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' Every text edit re-runs the tolerance check, so Next follows the box's content as the user
    ''' types.
    ''' </summary>
    Private Sub ToleranceTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceTextBox.TextChanged
        Call checkNextEnablePage2()
    End Sub
    ''' <summary>
    ''' Next needs a second layer. When the tolerance box is visible, its text must also parse as a
    ''' nonzero number: "0", an empty box or "abc" keep Next disabled, while "2.5" enables it. For a
    ''' non-point second layer, only the selection is needed.
    ''' </summary>
    Private Sub checkNextEnablePage2()
        'Check if the search distance is selected

        If Me.TargetLayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.ToleranceTextBox.Visible = True Then


            'check if value is selected
            If Me.ToleranceTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            Dim dTolerance As Double
            If Not Double.TryParse(Me.ToleranceTextBox.Text, dTolerance) OrElse dTolerance = 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            ' A valid tolerance restores the page help text in case an earlier error message was
            ' shown.
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = SystemColors.ControlText

        End If

        MainWizard.CurrentPage.NextEnabled = True

    End Sub
End Class
End Namespace
