' Runs a wizard that takes a feature layer, splits its editable fields into two lists, assigns a
' kind to each field left in lst1, and hands the result to FeatureClassBuilder.CleanPseudoNodes to
' build a new feature class. The layer chosen in cmbLay drives PopFieldsListBox and every
' LayerLookup.GetFieldValueKind call. The two field lists feed MappingGrid, where
' CheckPerfectresult decides whether Finish is enabled. Wizfinish turns lst2 into a plain list and
' the grid rows into a name-to-kind map, then adds any non-null result to the focus map.
' AppContext.SelectOutputClass fills pLayerDescriptor, which Wizfinish reads later. CurrentCol and
' CurrentRow are set by a grid cell click and read by the two popup click handlers, so a popup is
' only valid after a cell click.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports App

Namespace JalneVik
Public Class CleanPseudoWizard
    ''' <summary>
    ''' Filled by AppContext.SelectOutputClass when an output is chosen; Wizfinish later reads its
    ''' classReplace flag, location and names.
    ''' </summary>
    Dim pLayerDescriptor As AppContext.DatasetNameInfo
    Dim bIsLayerList As Boolean

    ''' <summary>
    ''' Cell last clicked in MappingGrid; OptionsList_Click and FieldPicker_Click write their choice
    ''' back into this cell, so they rely on MappingGrid_CellClick having set it.
    ''' </summary>
    Dim CurrentCol As Integer
    Dim CurrentRow As Integer

    ''' <summary>
    ''' Fills cmbLay with the layer names from LayerLookup.GetLayerNames; when that returns Nothing
    ''' or an empty collection, a message is shown, the form is closed and the grid sizing and help
    ''' text below are never reached.
    ''' </summary>
    Sub New()
        MyBase.New()
        bIsLayerList = False 'use classic layer handling
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        'Populate layers combo
        Dim pColl As New Collection
        pColl = LayerLookup.GetLayerNames(ResourceLoader.ane(9338))

        If pColl Is Nothing Then
            Dim rslt = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        ElseIf pColl.Count = 0 Then
            Dim rslt = MsgBox(ResourceLoader.ane(203921), 0 + 0, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count rather than from 0.
        For i As Integer = 1 To pColl.Count
            cmbLay.Items.Add(pColl(i))
        Next


        'Set grid size
        MappingGrid.Columns(0).Width = 80 * SharedDefinitions.DisplayScale
        ' Widths are multiplied by DisplayScale; at a scale of 1.5, column 1 becomes 255 pixels.
        ' The 170 here is the same width OptionsList_Click restores when column 2 is hidden.
        MappingGrid.Columns(1).Width = 170 * SharedDefinitions.DisplayScale
        MappingGrid.RowTemplate.Height = 18 * SharedDefinitions.DisplayScale
        MappingGrid.ColumnHeadersHeight = 20 * SharedDefinitions.DisplayScale

        ' All three pages share one help text, which CheckPerfectresult also puts back into
        ' labDescription once a partner pair checks out.
        LayerPage.HelpText = ResourceLoader.ane(291788)
        FieldsPage.HelpText = LayerPage.HelpText
        MappingPage.HelpText = LayerPage.HelpText

    End Sub

    ''' <summary>
    ''' Handles KeyEvents strokes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CleanPseudoWizard_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the same help topic as the wizard's own help button.
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, "etg_cleanpseudoobj.htm")
        End Select
    End Sub

    ''' <summary>
    ''' Translates the general help request on form level  from the wizard object 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, "etg_cleanpseudoobj.htm")
    End Sub

    ''' <summary>
    ''' Handles the cancel action of the wizard. Confirmation is asked.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WizCancel() Handles MainWizard.CancelClick

        'Cancel button is clicked
        Dim Rslt As MsgBoxResult = MsgBox(ResourceLoader.ane(203355), MsgBoxStyle.Question + _
                                         MsgBoxStyle.YesNo, ResourceLoader.ane(203440))

        ' Any answer other than Yes leaves the wizard open on its current page.
        If Rslt = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Handles the moving forward/backwards of the wizard.
    ''' </summary>
    ''' <param name="currentpage">The current active page of the wizard</param>
    ''' <remarks></remarks>
    Private Sub MainWizard_OnMoveNext(ByVal currentpage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' For FieldsPage only the Next/Finish state is refreshed; for MappingPage the grid is
        ' rebuilt from the fields still in lst1.
        If currentpage Is FieldsPage Then

            SetFieldsStatus()

        ElseIf currentpage Is MappingPage Then

            Dim FieldName As String
            Dim PseudoType As String

            ' One row per field left in lst1: column 0 gets the field name and column 1 gets a
            ' default kind.
            MappingGrid.RowCount = lst1.Items.Count
            With MappingGrid
                For i As Integer = 0 To .RowCount - 1
                    FieldName = lst1.Items(i).ToString
                    .Rows(i).Cells(0).Value = FieldName

                    Dim LayerName As String = cmbLay.Text
                    ' The two kinds tested here are the same ones MappingGrid_CellClick uses to
                    ' choose a popup list, and each default (58231, 114720) is the first entry of
                    ' sLine or sPoly there. Any other kind is shown as returned.
                    PseudoType = LayerLookup.GetFieldValueKind(LayerName, FieldName)
                    Select Case PseudoType
                        Case ResourceLoader.ane(129902)
                            .Rows(i).Cells(1).Value = ResourceLoader.ane(58231)
                        Case ResourceLoader.ane(129895)
                            .Rows(i).Cells(1).Value = ResourceLoader.ane(114720)
                        Case Else
                            .Rows(i).Cells(1).Value = PseudoType
                    End Select

                Next

            End With

            ' Sets Finish for the freshly filled grid, for example disabling it if a row still
            ' lacks a required partner.
            CheckPerfectresult()

        End If

    End Sub

    ''' <summary>
    ''' Handles the finish button of the wizard. All directives specified in the wizard are executed.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Wizfinish() Handles MainWizard.FinishClick
        ' The focus map is taken up front because a successful run adds the new feature class to
        ' it.
        Dim pApp As IApplication = AppContext.MxApplication
        Dim pMxd As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxd.FocusMap
        Dim pArray As List(Of String)
        Dim pValList As Dictionary(Of String, String)
        Dim pValue As String

        Try

            Dim pTitle As String = Me.Text
            Dim pOrgLayerName As String = cmbLay.Text
            Dim pResultName As String = txtResult.Text

            ' With classReplace set, a False from DeleteExistingClass stops the run before anything is written. It
            ' also clears the output name, so a new output must be chosen.
            If pLayerDescriptor.classReplace Then
                If Not AppContext.DeleteExistingClass(pLayerDescriptor.locationPath, pLayerDescriptor.baseName, pLayerDescriptor.locationCategory) Then
                    MainWizard.labDescription.Text = ResourceLoader.ane(203465) + pLayerDescriptor.fullName + ResourceLoader.ane(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If


            pArray = New List(Of String)


            ' The fields in lst2 are passed to CleanPseudoNodes as a separate list, apart from the mapped rows.
            For i As Integer = 0 To lst2.Items.Count - 1
                pArray.Add(lst2.Items(i).ToString)
            Next

            ' pValList maps each field name to its kind, or to kind, separator 63065 and partner
            ' when column 2 holds a name. pSetList holds partners already recorded, so a pair is
            ' passed only once. For rows A (kind K, partner B) and B (kind K, partner A), A is
            ' stored as K+separator+B and B goes into pSetList. When row B is reached, its name is
            ' found in pSetList and nothing is added for it.
            pValList = New Dictionary(Of String, String)
            Dim pSetList As New Dictionary(Of String, String)

            For i As Integer = 0 To MappingGrid.RowCount - 1
                Dim pName As String = MappingGrid.Rows(i).Cells(0).Value.ToString
                Dim pType As String = MappingGrid.Rows(i).Cells(1).Value.ToString

                ' Rows whose column 1 is empty are left out of pValList altogether.
                If Not Len(pType) = 0 Then
                    'A pseudofield has been selected.
                    If MappingGrid.ColumnCount = 3 Then
                        pValue = MappingGrid.Rows(i).Cells(2).Value.ToString
                        If Not Len(pValue) = 0 Then
                            If Not pSetList.ContainsKey(pName) Then
                                pValList.Add(pName, pType + ResourceLoader.ane(63065) + pValue)
                                If Not pSetList.ContainsKey(pValue) Then
                                    pSetList.Add(pValue, ResourceLoader.ane(291698))
                                End If
                            End If
                        Else
                            pValList.Add(pName, pType)
                        End If
                    Else
                        pValList.Add(pName, pType)
                    End If
                End If
            Next

            ' Starts empty and is passed to KeyTable.ew. Its value is shown on the result form
            ' when that check fails. Later, when the build returns Nothing, the label falls back
            ' to resource 203690 while this is still empty.
            Dim pResultNamePM As String = String.Empty

            'Set the progress form.
            Dim frm As New ResultLogoForm

            frm.Text = pTitle

            Dim pFeatClass As IFeatureClass = Nothing
            Dim pFLayer As IFeatureLayer = LayerLookup.GrabLayer(pOrgLayerName)

            pFeatClass = pFLayer.FeatureClass

            ' When KeyTable.ew returns False, the result form is shown with pResultNamePM and the
            ' wizard closes without building anything.
            If Not KeyTable.ew(pFeatClass, pResultNamePM, Nothing) Then

                'A featureclass is not possible
                frm.ResultLabel.Text = pResultNamePM

                'Dialog's starting position 'frm.Location -> argument error
                frm.StartPosition = FormStartPosition.Manual
                ' StartPosition must be Manual for Left and Top to take effect; this form is
                ' placed 20 pixels up and left of the wizard.
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Owner

                Dim frmRslt As DialogResult = frm.ShowDialog()
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'Do Goodness test
            Dim pMess As String = ResourceLoader.ane(155480)
            Dim pAppendToMessage As Boolean = True
            DialogHelper.ShowMessage(pMess, pTitle, pAppendToMessage)

            ' KeyTable.fc is given 100 and the source feature count; if KeyTable.gc then returns
            ' False, the finishing messages are posted and the wizard closes without calling
            ' CleanPseudoNodes.
            If Not KeyTable.gc(KeyTable.fc(100, pFeatClass.FeatureCount(Nothing))) Then
                Dim pNoDeleteError As Boolean

                pNoDeleteError = NativeMethods.ht(pTitle)
                pMess = ResourceLoader.ane(54127)
                DialogHelper.ShowMessage(pMess, pTitle, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'Clean the pseudo
            Dim pNewFClass As IFeatureClass = FeatureClassBuilder.CleanPseudoNodes(pFeatClass, pResultName, pArray, pValList)

            If Not pNewFClass Is Nothing Then

                LayerLookup.AddFeatureClassToMap(pNewFClass, pMap)
                frm.ResultLabel.Text = ResourceLoader.ane(137087)
                pMess = ResourceLoader.ane(54127)
                DialogHelper.ShowMessage(pMess, pTitle, True)
                pMess = ResourceLoader.ane(54036)
                DialogHelper.ShowMessage(pMess, "", False)
            Else

                'What's the name of the file
                If pResultNamePM = String.Empty Then
                    frm.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    frm.ResultLabel.Text = pResultNamePM
                End If

                pMess = ResourceLoader.ane(54021)
                DialogHelper.ShowMessage(pMess, pTitle, True)
                pMess = ResourceLoader.ane(54036)
                DialogHelper.ShowMessage(pMess, "", False)
            End If

            'Dialog's starting position 'frm.Location -> argument error
            frm.StartPosition = FormStartPosition.Manual
            ' The final result form opens at the wizard's own position, unlike the early-exit
            ' form, which is shifted by 20 pixels.
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Owner

            Dim frmDlgRslt As DialogResult = frm.ShowDialog()
            frm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception is shown as a message and the wizard stays open; steps already done,
            ' such as deleting an existing output class, are not undone.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub


    ''' <summary>
    ''' Choosing a layer shows the output controls and refills lst1 from that layer. It also empties
    ''' lst2 so no fields from the previous layer remain, then rechecks Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        PopFieldsListBox(cmbLay.Text)

        lst2.Items.Clear()

        SetControlStatus()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a layer, since the layer list must already have a
        ' selection.
        If cmbLay.SelectedIndex < 0 Then
            Dim n As MsgBoxResult = MsgBox(ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
            Exit Sub
        End If

        'Set value
        Dim pSuggestion As String = ResourceLoader.ane(203880)
        ' On success pLayerDescriptor is filled and its full name shown. Otherwise txtResult is
        ' cleared, which keeps Next disabled through SetControlStatus.
        If AppContext.SelectOutputClass(pSuggestion, pLayerDescriptor, Me) Then
            txtResult.Text = pLayerDescriptor.fullName
        Else
            txtResult.Text = String.Empty
        End If

        SetControlStatus()

    End Sub
    ''' <summary>
    ''' Lists in lst1 only editable fields that are not blob, geometry, OID or date and whose name
    ''' differs from resource 64580. lst2 is left as it is; the caller clears it.
    ''' </summary>
    Private Sub PopFieldsListBox(ByVal pLayerName As String)
        Dim pLay As IFeatureLayer = LayerLookup.GrabLayer(pLayerName)
        Dim pFC As IFeatureClass = pLay.FeatureClass
        Dim pFields As IFields

        pFields = pFC.Fields
        lst1.Items.Clear()

        Dim iEnd As Integer = pFields.FieldCount - 1

        For i As Integer = 0 To iEnd

            Dim pField As IField = pFields.Field(i)

            If pField.Editable Then

                If (pField.Type <> esriFieldType.esriFieldTypeBlob) And _
                        (pField.Type <> esriFieldType.esriFieldTypeGeometry) And _
                        (pField.Type <> esriFieldType.esriFieldTypeOID) And _
                        (pField.Type <> esriFieldType.esriFieldTypeDate) Then

                    If pField.Name <> ResourceLoader.ane(64580) Then
                        Dim n As Integer = lst1.Items.Add(pField.Name)
                    End If
                End If
            End If

        Next
    End Sub


    ''' <summary>
    ''' Next on the current page is enabled only when a layer is selected and the output name is
    ''' non-empty.
    ''' </summary>
    Private Sub SetControlStatus()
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
    ''' Selecting in lst1 clears lst2's selection, which fires lst2's handler and disables cmd1, so
    ''' only one move button is active at a time.
    ''' </summary>
    Private Sub lst1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst1.SelectedIndexChanged
        If lst1.Items.Count > 0 Then
            If lst1.SelectedItems.Count > 0 Then
                cmd0.Enabled = True
                lst2.ClearSelected()
            Else
                cmd0.Enabled = False
            End If
        Else
            cmd0.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of lst1_SelectedIndexChanged: selecting in lst2 clears lst1's selection, so only cmd1
    ''' stays enabled.
    ''' </summary>
    Private Sub lst2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged
        If lst2.Items.Count > 0 Then
            If lst2.SelectedItems.Count > 0 Then
                cmd1.Enabled = True
                lst1.ClearSelected()
            Else
                cmd1.Enabled = False
            End If
        Else
            cmd1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Selected items are copied in ascending order to keep their order, then removed in descending
    ''' order so indices still to be visited do not shift. With items 1 and 3 selected out of five,
    ''' removing 3 first leaves 1 valid; removing 1 first would move the old item 3 to index 2.
    ''' </summary>
    Private Sub cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd0.Click
        Dim i As Integer
        For i = 0 To lst1.Items.Count - 1
            If lst1.GetSelected(i) = True Then
                Dim n As Integer = lst2.Items.Add(lst1.Items(i))
            End If
        Next

        For i = lst1.Items.Count - 1 To 0 Step -1
            If lst1.GetSelected(i) = True Then
                lst1.Items.RemoveAt(i)
            End If
        Next

        SetFieldsStatus()

    End Sub

    ''' <summary>
    ''' Same copy-then-remove-backwards pattern as cmd0_Click, moving fields from lst2 back to lst1.
    ''' </summary>
    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        For i = 0 To lst2.Items.Count - 1
            If lst2.GetSelected(i) = True Then
                Dim n As Integer = lst1.Items.Add(lst2.Items(i))
            End If
        Next

        For i = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) = True Then
                lst2.Items.RemoveAt(i)
            End If
        Next

        SetFieldsStatus()

    End Sub

    ''' <summary>
    ''' With lst1 empty there is nothing to map, so Finish is allowed straight from the fields page
    ''' and Next is blocked. Otherwise the mapping page must be visited first.
    ''' </summary>
    Private Sub SetFieldsStatus()
        If lst1.Items.Count = 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            MainWizard.CurrentPage.FinishEnabled = True

            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True
        MainWizard.CurrentPage.FinishEnabled = False

    End Sub

    ''' <summary>
    ''' Clicks on the header row (index -1) are ignored. A column 1 click opens OptionsList over the
    ''' cell, and a column 2 click opens FieldPicker only for the two partner kinds. Any exception
    ''' is swallowed, leaving both popups hidden.
    ''' </summary>
    Private Sub MappingGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MappingGrid.CellClick
        Try
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            CurrentCol = e.ColumnIndex
            CurrentRow = e.RowIndex
            Dim sVal As String = MappingGrid.Item(CurrentCol, CurrentRow).Value.ToString
            OptionsList.Visible = False
            FieldPicker.Visible = False

            If CurrentRow > -1 Then
                OptionsList.Visible = False

                If CurrentCol = 1 Then

                    Dim rd As System.Drawing.Rectangle
                    Dim nLeft, nTop, nWidth As Integer

                    Dim sPointField As String
                    Dim sPseudoType As String
                    Dim sOrgLayerName As String = cmbLay.Text

                    rd = MappingGrid.GetCellDisplayRectangle(CurrentCol, CurrentRow, True)
                    sPointField = MappingGrid.Item(0, CurrentRow).Value.ToString
                    sPseudoType = LayerLookup.GetFieldValueKind(sOrgLayerName, sPointField)

                    ' The popup's position adds the offsets of the wizard, the page, the grid and
                    ' the cell rectangle; with those at 10, 5, 20 and 100, the left edge is 135.
                    nLeft = MainWizard.Left + MappingPage.Left + MappingGrid.Left + rd.Left
                    nTop = MainWizard.Top + MappingPage.Top + MappingGrid.Top + rd.Top
                    nWidth = MappingGrid.Item(CurrentCol, CurrentRow).Size.Width

                    Dim sLine() As String = {ResourceLoader.ane(58231), ResourceLoader.ane(114681), ResourceLoader.ane(115592)}
                    Dim sPoly() As String = {ResourceLoader.ane(114720), ResourceLoader.ane(114705), ResourceLoader.ane(114690), _
                                        ResourceLoader.ane(115592), ResourceLoader.ane(186611), ResourceLoader.ane(115611)}

                    ' If the field's kind matches neither value, DataSource keeps whatever list it
                    ' was given before.
                    If sPseudoType = ResourceLoader.ane(129895) Then
                        OptionsList.DataSource = sPoly
                    ElseIf sPseudoType = ResourceLoader.ane(129902) Then
                        OptionsList.DataSource = sLine
                    End If


                    Dim nHeight As Integer
                    ' sPoly has six entries and so gets a fixed 80; sLine has three and gets 3*15
                    ' = 45. Either height is then multiplied by DisplayScale.
                    If OptionsList.Items.Count > 5 Then
                        nHeight = 80
                    Else
                        nHeight = OptionsList.Items.Count * 15
                    End If


                    OptionsList.Location = New System.Drawing.Point(nLeft, nTop)
                    OptionsList.Width = nWidth
                    OptionsList.Height = nHeight * SharedDefinitions.DisplayScale
                    ' Preselects the cell's current value so the list opens on it.
                    OptionsList.SelectedItem = sVal
                    OptionsList.Visible = True

                ElseIf CurrentCol = 2 Then

                    Dim rd As System.Drawing.Rectangle
                    Dim nLeftPoint, nTopPoint, nWidthPoint As Integer
                    Dim sPointField As String
                    Dim sType As String

                    Dim nHeightPoint As Integer

                    rd = MappingGrid.GetCellDisplayRectangle(CurrentCol, CurrentRow, True)
                    sPointField = MappingGrid.Item(0, CurrentRow).Value.ToString
                    sType = MappingGrid.Item(1, CurrentRow).Value.ToString

                    ' Only the two kinds that need a partner open FieldPicker; for other kinds a
                    ' column 2 click shows nothing.
                    If sType = ResourceLoader.ane(186611) Or sType = ResourceLoader.ane(115611) Then
                        FieldPicker.Items.Clear()
                        For i As Integer = 0 To MappingGrid.Rows.Count - 1
                            Dim sName As String = MappingGrid.Item(0, i).Value.ToString
                            ' The clicked row is skipped so a field cannot be its own partner, and
                            ' only fields whose kind is 129895 are offered.
                            If (i <> CurrentRow) Then
                                Dim sLayerName As String = cmbLay.Text
                                Dim pSType As String = LayerLookup.GetFieldValueKind(sLayerName, sName)
                                If (pSType = ResourceLoader.ane(129895)) Then
                                    FieldPicker.Items.Add(sName)
                                End If
                            End If
                        Next

                        nLeftPoint = MainWizard.Left + MappingPage.Left + MappingGrid.Left + rd.Left
                        nTopPoint = MainWizard.Top + MappingPage.Top + MappingGrid.Top + rd.Top
                        nWidthPoint = MappingGrid.Item(CurrentCol, CurrentRow).Size.Width

                        nHeightPoint = 80

                        FieldPicker.Location = New System.Drawing.Point(nLeftPoint, nTopPoint)
                        FieldPicker.Width = nWidthPoint
                        FieldPicker.Height = nHeightPoint * SharedDefinitions.DisplayScale
                        FieldPicker.SelectedItem = sVal
                        FieldPicker.Visible = True

                    End If

                End If
            End If
        Catch

        End Try
    End Sub

    Private Sub OptionsList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsList.Click
        ' After storing the choice, every row is rescanned. Rows not of a partner kind have column
        ' 2 cleared, and column 2 is shown only while at least one row has a partner kind. The
        ' widths 90 + 80 add up to the single-column 170, so the grid's total width stays the
        ' same.
        MappingGrid.Item(CurrentCol, CurrentRow).Value = OptionsList.Text
        OptionsList.Visible = False

        Dim blnSign As Boolean = False

        For i As Integer = 0 To MappingGrid.Rows.Count - 1
            Dim sType As String = MappingGrid.Item(1, i).Value.ToString

            If sType = ResourceLoader.ane(186611) Or sType = ResourceLoader.ane(115611) Then
                blnSign = True
            Else
                MappingGrid.Item(2, i).Value = String.Empty
            End If
        Next

        If blnSign Then
            MappingGrid.Columns(1).Width = 90 * SharedDefinitions.DisplayScale
            MappingGrid.Columns(2).Width = 80 * SharedDefinitions.DisplayScale
            MappingGrid.Columns(2).Visible = True
        Else
            MappingGrid.Columns(1).Width = 170 * SharedDefinitions.DisplayScale
            MappingGrid.Columns(2).Width = 80 * SharedDefinitions.DisplayScale
            MappingGrid.Columns(2).Visible = False
        End If
        CheckPerfectresult()
    End Sub

    Private Sub FieldPicker_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldPicker.Click
        ' Stores the chosen partner, then updates the partner's row to match. If row A of type T
        ' picks B, row B gets type T and partner A, which is exactly what CheckPerfectresult
        ' requires of a pair.
        MappingGrid.Item(CurrentCol, CurrentRow).Value = FieldPicker.Text
        FieldPicker.Visible = False

        Dim sName As String = MappingGrid.Item(1, CurrentRow).Value.ToString
        Dim sCntrLine As String = MappingGrid.Item(0, CurrentRow).Value.ToString
        Dim sPoly As String = MappingGrid.Item(2, CurrentRow).Value.ToString

        For i As Integer = 0 To MappingGrid.Rows.Count - 1
            Dim sVal As String = MappingGrid.Item(0, i).Value.ToString
            If sVal = sPoly Then
                MappingGrid.Item(1, i).Value = sName
                MappingGrid.Item(2, i).Value = sCntrLine
            End If
        Next

        CheckPerfectresult()
    End Sub

    ''' <summary>
    ''' Every row with one of the two partner kinds must name a partner whose row has the same type
    ''' and points back to it. The first row that fails puts a red message naming its field in
    ''' labDescription, disables Finish and stops. Rows of other kinds have column 2 cleared.
    ''' Exceptions are swallowed, leaving Finish as it was.
    ''' </summary>
    Private Sub CheckPerfectresult()
        Dim sPName As String = String.Empty
        Dim sCName As String = String.Empty
        Dim sPoly As String = String.Empty
        Try
            For i As Integer = 0 To MappingGrid.Rows.Count - 1

                ' sCName and sPName are not reset for each row, so a cell holding Nothing keeps the
                ' value read from the previous row. sPoly is empty when the row has no partner.
                If Not MappingGrid.Item(0, i).Value Is Nothing Then
                    sCName = MappingGrid.Item(0, i).Value.ToString
                End If

                If Not MappingGrid.Item(1, i).Value Is Nothing Then
                    sPName = MappingGrid.Item(1, i).Value.ToString
                End If

                sPoly = String.Empty
                If Not MappingGrid.Item(2, i).Value Is Nothing Then
                    sPoly = MappingGrid.Item(2, i).Value.ToString
                End If

                If sPName = ResourceLoader.ane(186611) Or sPName = ResourceLoader.ane(115611) Then
                    If Len(sPoly) = 0 Then
                        MainWizard.labDescription.Text = ResourceLoader.ane(291707) + sCName
                        MainWizard.labDescription.ForeColor = Color.Red
                        MainWizard.CurrentPage.FinishEnabled = False
                        Exit Sub
                    End If
                    ' For row A (type T, partner B), row B must read type T and partner A; B with
                    ' partner C or another type fails.
                    For j As Integer = 0 To MappingGrid.Rows.Count - 1
                        If Not j = i Then
                            Dim sName As String = MappingGrid.Item(0, j).Value.ToString
                            If sName = sPoly Then
                                Dim sType As String = MappingGrid.Item(1, j).Value.ToString
                                Dim sCenterline As String = MappingGrid.Item(2, j).Value.ToString

                                If sType <> sPName Or sCenterline <> sCName Then
                                    MainWizard.labDescription.Text = ResourceLoader.ane(291707) + sCName
                                    MainWizard.labDescription.ForeColor = Color.Red
                                    MainWizard.CurrentPage.FinishEnabled = False
                                    Exit Sub
                                Else
                                    ' A matching pair puts the page's help text back in place of
                                    ' any earlier red message.
                                    MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                                    MainWizard.labDescription.ForeColor = SystemColors.ControlText
                                End If
                            End If
                        End If
                    Next
                Else
                    MappingGrid.Item(2, i).Value = String.Empty
                End If

            Next
            ' Reached only when no row failed, so Finish is enabled.
            MainWizard.CurrentPage.FinishEnabled = True
        Catch

        End Try
    End Sub
End Class
End Namespace
