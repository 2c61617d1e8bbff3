' A three-page wizard gathers two polygon layers from the current map, a result dataset name, a
' set of fields from the second layer and one transfer option per field, then passes them to
' FeatureMerger.TransferPolygons. On the first page, SecondLayerCombo lists every polygon class
' except the one chosen in FirstLayerCombo, and a result name must be picked through
' cmdResultShape before Next is enabled. Choosing the second layer fills AvailableFieldsList with
' its editable attribute fields, and the fields moved to SelectedFieldsList become the rows of
' AttributeGrid. Clicking a transfer cell opens a drop-down whose choice is written back into the
' grid. On Finish the grid becomes a field-to-option dictionary, both feature classes are checked,
' and a result form reports the outcome while a successful result layer is added to the focus map.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Public Class TransferPolygonAttributesWizard

    ''' <summary>
    ''' Filled by AppContext.GWgpGetNewName when the result name is picked; FinishClick later reads
    ''' its fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private pFullName As AppContext.DatasetNameInfo 'pour sauvegarder les noms de fichier

    Private bMessageCloseForm As Boolean = False

    ''' <summary>
    ''' Cell last clicked in AttributeGrid, recorded by AttributeGrid_CellClick so that the
    ''' drop-down Click handlers know which cell to write the chosen text into.
    ''' </summary>
    Private selectedColumn As Integer
    Private selectedRow As Integer

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'requise par le Concepteur Windows Form
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim i As Integer

        'fill in combo box of dataset, feature class or shapefile in current ArcMap application
        Dim col As Microsoft.VisualBasic.Collection
        col = New Microsoft.VisualBasic.Collection
        ' The returned collection replaces the empty one created just above. Both a Nothing result
        ' and an empty result show the same message and close the form, and Exit Sub skips the
        ' combo filling and grid sizing.
        col = LayerLookup.getListOfPolygonClasses(msg(9171))
        If col Is Nothing Then
            Dim MsgBoxResult As MsgBoxResult
            MsgBoxResult = MsgBox(msg(203921), MsgBoxStyle.OkOnly, msg(203980))
            Me.Close()
            Exit Sub
        End If

        If col.Count = 0 Then
            Dim MsgBoxResult As MsgBoxResult
            MsgBoxResult = MsgBox(msg(203921), MsgBoxStyle.OkOnly, msg(203980))
            Me.Close()
            Exit Sub
        End If

        ' A VisualBasic Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To col.Count
            Me.FirstLayerCombo.Items.Add(col.Item(i))
        Next

        ' set widths of datagridview columns and cells depending on display scale
        Me.AttributeGrid.Columns(0).Width = CType(80 * SharedDefinitions.DisplayScale, Integer)
        ' Sizes are scaled by DisplayScale and rounded to Integer; at a scale of 1.5, column 0
        ' becomes 120, column 1 becomes 255, rows become 27 and the header becomes 30.
        Me.AttributeGrid.Columns(1).Width = CType(170 * SharedDefinitions.DisplayScale, Integer)
        Me.AttributeGrid.RowTemplate.Height = CType(18 * SharedDefinitions.DisplayScale, Integer)
        Me.AttributeGrid.ColumnHeadersHeight = CType(20 * SharedDefinitions.DisplayScale, Integer)

        Me.LayerPage.HelpText = msg(234286)

        'Set the same helptext as the package for the others forms
        Me.FieldPage.HelpText = Me.LayerPage.HelpText
        ' All three pages show the help text set on LayerPage.
        Me.AttributePage.HelpText = Me.LayerPage.HelpText

    End Sub

    Private Sub TransferPolygonAttributesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same compiled help topic as the wizard's Help button.
                Call HelpNative.ExecFileInHlpSys(Me.Handle.ToInt32, "VelriVanTrgt.chm::/idh_transfer_polygons.htm")
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpNative.ExecFileInHlpSys(Me.Handle.ToInt32, "VelriVanTrgt.chm::/idh_transfer_polygons.htm")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' on cancel, display msg, if cancel, exit
        Dim iRep As MsgBoxResult
        ' The form closes only when the user answers Yes; answering No leaves the wizard open on
        ' its current page.
        iRep = MsgBox(msg(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, msg(203440))

        If iRep = MsgBoxResult.No Then
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal curPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' For the field page, Next is re-evaluated from the number of selected fields before the
        ' move goes ahead.
        If curPage Is Me.FieldPage Then
            enableNextWizard3()

            Exit Sub
        End If

        If curPage Is Me.AttributePage Then
            Dim shpfield As String
            Dim field1 As String
            Dim grid As DataGridView
            Dim i As Integer
            Dim ySum As Double
            grid = Me.AttributeGrid
            ' Setting RowCount makes grid row i match SelectedFieldsList item i. Every row then
            ' has both of its cells written, so values left from an earlier pass are replaced with
            ' defaults.
            grid.RowCount = SelectedFieldsList.Items.Count()

            ' Reading Rows(0) needs at least one row. enableNextWizard3 keeps Next disabled while
            ' SelectedFieldsList is empty.
            ySum = Me.AttributeGrid.Rows(0).Height

            For i = 0 To grid.RowCount - 1
                shpfield = SelectedFieldsList.Items.Item(i).ToString
                grid.Rows(i).Cells(0).Value = shpfield

                Dim MySHPGeoType As String = SecondLayerCombo.Text
                ' The type is looked up on the layer in SecondLayerCombo, because the selected
                ' fields came from that layer.
                field1 = LayerLookup.getcorrespondingBasicFieldType(MySHPGeoType, shpfield)

                ' Boolean and Integer fields start on the first option that
                ' AttributeGrid_CellClick offers for their type. Any other type shows its type
                ' name as the cell value.
                If field1 = "Boolean" Then
                    grid.Rows(i).Cells(1).Value = msg(102097)
                ElseIf field1 = "Integer" Then
                    grid.Rows(i).Cells(1).Value = msg(104075)
                Else
                    grid.Rows(i).Cells(1).Value = field1
                End If

                ySum = ySum + grid.Rows(i).Height
            Next

            grid = Nothing
            ' getnextValue enables Finish once the grid has been filled.
            getnextValue()
            Exit Sub
        End If

    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pMxApp As IApplication
        Dim pDoc As IMxDocument
        Dim pMap As IMap

        pMxApp = CType(AppContext.MxApplication, IApplication)
        pDoc = CType(pMxApp.Document, IMxDocument)

        pMap = pDoc.FocusMap

        Dim pTransferPolygonsWindow As ResultLogoForm
        Try
            ' set variables according to user entries 
            Dim sCaption As String = Me.Text() 'caption of this form = caption of the window do display
            Dim sLayerName As String = Me.FirstLayerCombo.Text ' feature layer de polygones a modifier
            Dim sLayerName1 As String = Me.SecondLayerCombo.Text 'feature class name
            Dim sFullName As String = pFullName.fullName 'shapefile name

            ' When the result replaces an existing class, gpCheckName must pass. Otherwise a red
            ' message appears in the wizard description, txtResult is cleared and the form stays
            ' open without running the transfer.
            If pFullName.classReplace = True Then

                If (AppContext.gpCheckName(pFullName.locationPath, pFullName.baseName, pFullName.locationCategory) = False) Then
                    MainWizard.labDescription.Text = msg(203465) & pFullName.fullName & msg(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' fill array containing list of fields to be transfered
            Dim pTableFields() As String
            ReDim pTableFields(SelectedFieldsList.Items.Count - 1)
            Dim i As Integer
            For i = 0 To SelectedFieldsList.Items.Count - 1
                pTableFields(i) = SelectedFieldsList.Items.Item(i).ToString
            Next

            ' create new dictionary
            Dim dict As Dictionary(Of String, String)
            dict = New Dictionary(Of String, String)

            ' fill dictionary with information from datagridview
            ' key is name of source field, value is content of the transfer column
            Dim j As Integer
            Dim key As String
            Dim value As String
            ' Rows whose transfer cell is empty are skipped, and a repeated source field keeps its
            ' first value. For example, rows ("POP","X") and ("POP","Y") give a dictionary holding
            ' only POP→X.
            For j = 0 To AttributeGrid.RowCount - 1

                key = AttributeGrid.Rows(j).Cells(0).Value.ToString
                value = AttributeGrid.Rows(j).Cells(1).Value.ToString

                If Len(value) <> 0 Then

                    If dict.ContainsKey(key) = False Then
                        dict.Add(key, value)
                    End If

                End If

            Next

            ' ajout du nom du directory du shapefile modele par defaut
            Dim pFullNameShapeFileModele As String = String.Empty


            ' création de la fenêtre d'affichage du resultat
            pTransferPolygonsWindow = New ResultLogoForm
            pTransferPolygonsWindow.Text = sCaption
            Dim pPolygonModel As IFeatureClass
            pPolygonModel = Nothing

            ' The layer from FirstLayerCombo is the one being modified. The layer from
            ' SecondLayerCombo supplies the fields named in the dictionary, and both are found by
            ' display name.
            Dim pCurrentLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.getFeatureLayer(sLayerName)
            Dim tCurrentFeatureClass As IFeatureClass = pCurrentLayer.FeatureClass
            Dim pCurrentLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.getFeatureLayer(sLayerName1)
            Dim tCurrentFeatureClass1 As IFeatureClass = pCurrentLayer1.FeatureClass
            ' When the field check fails, the result form opens modally 20 pixels up and left of
            ' the wizard, the wizard closes and the transfer never runs.
            If KeyTable.esriTestFieldsPerso_transfer(tCurrentFeatureClass, pFullNameShapeFileModele, tCurrentFeatureClass1) = False Then
                pTransferPolygonsWindow.ResultLabel.Text = pFullNameShapeFileModele

                '해당 폼의 위치를 설정해준다
                pTransferPolygonsWindow.StartPosition = FormStartPosition.Manual
                pTransferPolygonsWindow.Left = Me.Left - 20
                pTransferPolygonsWindow.Top = Me.Top - 20

                pTransferPolygonsWindow.Owner = Me.Owner
                Dim x As DialogResult
                x = pTransferPolygonsWindow.ShowDialog()
                pTransferPolygonsWindow.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' message de demarrage du traitement
            Dim sMsg1 As String = msg(155480)
            Dim bLog1 As Boolean = True
            ' Writes the start message to a window captioned like this form; the count failure
            ' path below closes that window with KillWindow(sCaption).
            DialogHelper.writeInWindow(sMsg1, sCaption, bLog1)
            ' comptage du nombre d'enregistrements des features
            If KeyTable.CheckNbElts(KeyTable.GetFeatureLimitCount(100, tCurrentFeatureClass.FeatureCount(Nothing))) = False Or KeyTable.CheckNbElts(KeyTable.GetFeatureLimitCount(100, tCurrentFeatureClass1.FeatureCount(Nothing))) = False Then
                Dim bMessageCloseForm1 As Boolean = NativeMethods.KillWindow(sCaption)

                ' message de fin du traitement
                Dim sMsg As String = msg(54127)
                Dim bLog As Boolean = True
                DialogHelper.writeInWindow(sMsg, sCaption, bLog)
                DialogHelper.writeInWindow(msg(54036), "", False)
                pTransferPolygonsWindow.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If


            ' TransferPolygons receives the layer to modify, the source layer, the chosen output
            ' name and the field-to-option dictionary. It returns the resulting feature class, or
            ' Nothing on failure.
            pPolygonModel = FeatureMerger.TransferPolygons(tCurrentFeatureClass, tCurrentFeatureClass1, sFullName, dict)

            ' On success the new class is loaded into the focus map taken at the start of this
            ' method, and the success text goes on the result label. In both branches the end
            ' message is logged under the form caption, followed by msg(54036) with no caption or
            ' log.
            If Not pPolygonModel Is Nothing Then

                ' add new feature layer
                LayerLookup.subLoadInternalShapeFileInActualView(pPolygonModel, pMap)
                pTransferPolygonsWindow.ResultLabel.Text = msg(137087)

                ' message de fin du traitement
                Dim sMsg As String = msg(54127)
                Dim bLog As Boolean = True
                DialogHelper.writeInWindow(sMsg, sCaption, bLog)
                Dim sMsg3 As String = msg(54036)
                Dim sNoCaption As String = ""
                Dim bLog3 As Boolean = False
                DialogHelper.writeInWindow(sMsg3, sNoCaption, bLog3)
            Else
                ' message de fin du traitement
                If pFullNameShapeFileModele = String.Empty Then
                    pTransferPolygonsWindow.ResultLabel.Text = msg(203690)
                Else
                    pTransferPolygonsWindow.ResultLabel.Text = pFullNameShapeFileModele
                End If
                ' A failed transfer logs msg(54021) instead of the normal end message msg(54127).
                Dim sMsg As String = msg(54021)
                Dim bLog As Boolean = True
                DialogHelper.writeInWindow(sMsg, sCaption, bLog)
                Dim sMsg3 As String = msg(54036)
                Dim sNoCaption As String = ""
                Dim bLog3 As Boolean = False
                DialogHelper.writeInWindow(sMsg3, sNoCaption, bLog3)

            End If


            ' 해당 폼의 위치를 설정해준다
            pTransferPolygonsWindow.StartPosition = FormStartPosition.Manual
            pTransferPolygonsWindow.Left = Me.Left
            pTransferPolygonsWindow.Top = Me.Top

            pTransferPolygonsWindow.Owner = Me.Owner
            Dim z As DialogResult
            z = pTransferPolygonsWindow.ShowDialog()
            pTransferPolygonsWindow.Dispose()

            Me.Close()
            Me.Finalize()


        Catch ex As Exception
            DialogHelper.writeInWindow(msg(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally

            ' The document and map references are shared with the host and are left for it to manage.

        End Try
    End Sub

    ''' <summary>
    ''' Picking the first layer reveals the remaining first-page controls and rebuilds
    ''' SecondLayerCombo. Its selection is cleared, so enableNextWizard1 disables Next until a
    ''' second layer is chosen again.
    ''' </summary>
    Private Sub FirstLayerCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstLayerCombo.SelectedIndexChanged
        Dim sSource As String

        Me.SecondLayerLabel.Visible = True
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.ResultLayerLabel.Visible = True
        Me.SecondLayerCombo.Visible = True

        Dim layerNames As Microsoft.VisualBasic.Collection
        layerNames = New Microsoft.VisualBasic.Collection

        Dim iterator As Integer

        SecondLayerCombo.Items.Clear()
        SecondLayerCombo.Text = String.Empty

        Dim shpFields As Object

        sSource = msg(9171)

        layerNames = LayerLookup.getListOfPolygonClasses(sSource)

        For iterator = 1 To layerNames.Count
            ' The chosen layer is excluded by comparing display text, so every polygon class with
            ' a different name is offered as the second layer.
            If FirstLayerCombo.Text <> CStr(layerNames.Item(iterator)) Then
                shpFields = Me.SecondLayerCombo.Items.Add(layerNames.Item(iterator))
            End If

        Next
        enableNextWizard1()

    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Dim i As Integer
        ' Selected items are copied first in ascending order so they keep their relative order in
        ' AvailableFieldsList. A second pass then removes them from highest index to lowest so
        ' that earlier indices stay valid; with items 1 and 3 selected, removing 3 first leaves
        ' item 1 at index 1.
        For i = 0 To Me.SelectedFieldsList.Items.Count - 1
            If Me.SelectedFieldsList.GetSelected(i) Then
                Me.AvailableFieldsList.Items.Add(Me.SelectedFieldsList.Items.Item(i))
            End If
        Next
        For i = Me.SelectedFieldsList.Items.Count - 1 To 0 Step -1
            If Me.SelectedFieldsList.GetSelected(i) Then
                Me.SelectedFieldsList.Items.RemoveAt(i)

            End If
        Next
        ' Removing the last selected field disables Next on the field page.
        enableNextWizard3()

    End Sub

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim i As Integer
        ' Uses the same copy-then-reverse-remove pattern as RemoveButton_Click, moving items the
        ' other way.
        For i = 0 To Me.AvailableFieldsList.Items.Count - 1
            If Me.AvailableFieldsList.GetSelected(i) Then
                Me.SelectedFieldsList.Items.Add(Me.AvailableFieldsList.Items.Item(i))
            End If
        Next
        For i = Me.AvailableFieldsList.Items.Count - 1 To 0 Step -1
            If Me.AvailableFieldsList.GetSelected(i) Then
                Me.AvailableFieldsList.Items.RemoveAt(i)
            End If
        Next
        enableNextWizard3()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' A result name can only be chosen after the first layer is selected.
        If Me.FirstLayerCombo.SelectedIndex < 0 Then
            MsgBox(msg(205145), MsgBoxStyle.OkOnly, msg(148))
            Exit Sub
        End If

        Dim sFilter As String = msg(203880)

        ' If the naming dialog does not return True, txtResult is cleared, which keeps Next
        ' disabled in enableNextWizard1.
        If (AppContext.GWgpGetNewName(sFilter, pFullName, Me)) = True Then

            txtResult.Text = pFullName.fullName
        Else
            txtResult.Text = String.Empty

        End If

        enableNextWizard1()

    End Sub

    Private Sub SecondLayerCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondLayerCombo.SelectedIndexChanged
        ' Changing the source layer reloads its fields and empties SelectedFieldsList, so no field
        ' from the previous layer carries over into the grid.
        Call getNewListOfFields(Me.SecondLayerCombo.Text)
        Me.SelectedFieldsList.Items.Clear()
        enableNextWizard1()
    End Sub

    Private Sub getNewListOfFields(ByVal layer As String)
        Dim currentFeatureLayer As IFeatureLayer = LayerLookup.getFeatureLayer(layer)
        Dim currentFeatureClass As IFeatureClass = currentFeatureLayer.FeatureClass
        Dim currentFields As IFields = currentFeatureClass.Fields
        Dim i As Integer
        Dim f As IField

        ' clear the list of fields
        Me.AvailableFieldsList.Items.Clear()

        ' fill the list with the editable fields of the layer
        For i = 0 To currentFields.FieldCount - 1
            f = currentFields.Field(i)
            If f.Editable = True Then
                ' Only editable fields that are not blob, geometry, object ID or date are listed.
                ' A field named exactly "Shape_Length" is also left out, and that name comparison
                ' is case-sensitive.
                If f.Type <> esriFieldType.esriFieldTypeBlob And f.Type <> esriFieldType.esriFieldTypeGeometry And f.Type <> esriFieldType.esriFieldTypeOID And f.Type <> esriFieldType.esriFieldTypeDate Then
                    If f.Name <> "Shape_Length" Then
                        Dim results As Integer = Me.AvailableFieldsList.Items.Add(f.Name)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Next on the current page is enabled only when both layer combos have a selection and a
    ''' result name is present. It is called after any of these three inputs changes.
    ''' </summary>
    Private Sub enableNextWizard1()
        If Me.FirstLayerCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        If Me.SecondLayerCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True

    End Sub


    Private Sub AvailableFieldsList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailableFieldsList.SelectedIndexChanged
        If Me.AvailableFieldsList.Items.Count > 0 Then
            ' Selecting in one list clears the selection in the other, so only one list holds a
            ' selection and Add or Remove applies to a single side.
            If Me.AvailableFieldsList.SelectedItems.Count > 0 Then
                ' enable AddButton
                Me.AddButton.Enabled = True
                Me.SelectedFieldsList.ClearSelected()
            Else
                ' disable AddButton
                Me.AddButton.Enabled = False
            End If
        Else
            Me.AddButton.Enabled = False
        End If

    End Sub

    Private Sub SelectedFieldsList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedFieldsList.SelectedIndexChanged
        If Me.SelectedFieldsList.Items.Count > 0 Then
            If Me.SelectedFieldsList.SelectedItems.Count > 0 Then
                ' enable RemoveButton
                Me.RemoveButton.Enabled = True
                Me.AvailableFieldsList.ClearSelected()

            Else
                ' disable RemoveButton
                Me.RemoveButton.Enabled = False
            End If
        Else
            Me.RemoveButton.Enabled = False
        End If
    End Sub

    Private Sub enableNextWizard3()
        ' Next stays disabled while no field is selected for transfer.
        If Me.SelectedFieldsList.Items.Count = 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub AttributeGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles AttributeGrid.CellClick
        Dim currentValue As String
        Dim cellRect As Rectangle
        Dim integerOptions() As String
        Dim sourceField, fieldType As String
        Dim booleanOptions() As String
        Dim listLeft, cellWidth, listTop, listHeight As Integer
        Dim layerName As String
        Try
            ' Clicks on the column header row (index -1) are ignored.
            If e.RowIndex = -1 Then
                Return
            End If
            selectedColumn = e.ColumnIndex
            selectedRow = e.RowIndex
            currentValue = Me.AttributeGrid.Item(selectedColumn, selectedRow).Value.ToString
            Me.CellDropDown.Visible = False
            Me.CellSmallDropDown.Visible = False
            If selectedRow > -1 Then
                Me.CellDropDown.Visible = False
                ' Only the transfer column opens a drop-down, and the field type is looked up from
                ' the source field name in column 0 of the same row.
                If selectedColumn = 1 Then
                    cellRect = Me.AttributeGrid.GetCellDisplayRectangle(selectedColumn, selectedRow, True)
                    sourceField = Me.AttributeGrid.Item(0, selectedRow).Value.ToString
                    layerName = Me.SecondLayerCombo.Text
                    fieldType = LayerLookup.getcorrespondingBasicFieldType(layerName, sourceField)
                    ' The drop-down's position is the sum of the offsets of MainWizard,
                    ' AttributePage, AttributeGrid and the cell rectangle, which places it over
                    ' the clicked cell.
                    listLeft = Me.MainWizard.Left + Me.AttributePage.Left + Me.AttributeGrid.Left + cellRect.Left
                    listTop = Me.MainWizard.Top + Me.AttributePage.Top + Me.AttributeGrid.Top + cellRect.Top
                    cellWidth = Me.AttributeGrid.Item(selectedColumn, selectedRow).Size.Width
                    booleanOptions = New String() {msg(102097)}
                    integerOptions = New String() {msg(104075), msg(104064), msg(102097)}
                    If fieldType = "Integer" Then
                        Me.CellDropDown.DataSource = integerOptions
                    ElseIf fieldType = "Boolean" Then
                        Me.CellDropDown.DataSource = booleanOptions
                    End If
                    ' Lists with more than five items are capped at 80; otherwise each item takes
                    ' 15, scaled by DisplayScale. For example, the three integer options give 45,
                    ' or 67 at a scale of 1.5.
                    If Me.CellDropDown.Items.Count > 5 Then
                        listHeight = 80
                    Else
                        listHeight = Me.CellDropDown.Items.Count * 15
                    End If
                    Me.CellDropDown.Location = New Point(listLeft, listTop)
                    Me.CellDropDown.Width = cellWidth
                    Me.CellDropDown.Height = CInt(listHeight * SharedDefinitions.DisplayScale)
                    ' Preselects the option that matches the cell's current text.
                    Me.CellDropDown.SelectedItem = currentValue
                    ' The drop-down is shown only for Integer fields. Boolean fields get their
                    ' data source set, but their cell keeps its value.
                    If fieldType = "Integer" Then
                        Me.CellDropDown.Visible = True
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub CellDropDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CellDropDown.Click
        ' Writes the chosen option into the cell remembered by AttributeGrid_CellClick, then hides
        ' the list and enables Finish.
        Me.AttributeGrid.Item(selectedColumn, selectedRow).Value = Me.CellDropDown.Text
        Me.CellDropDown.Visible = False
        getnextValue()
    End Sub

    Private Sub CellSmallDropDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CellSmallDropDown.Click
        ' Works like CellDropDown_Click for CellSmallDropDown.
        Me.AttributeGrid.Item(selectedColumn, selectedRow).Value = Me.CellSmallDropDown.Text
        Me.CellSmallDropDown.Visible = False
        getnextValue()
    End Sub

    Private Sub getnextValue()
        ' read fields and values of each row
        Dim i As Integer
        Dim iField, iValue As String
        ' Reads both cells of each row without keeping them; the method's lasting effect is
        ' enabling Finish on the current page.
        For i = 0 To AttributeGrid.Rows.Count - 1
            iValue = AttributeGrid.Item(1, i).Value.ToString
            iField = AttributeGrid.Item(0, i).Value.ToString

        Next
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
