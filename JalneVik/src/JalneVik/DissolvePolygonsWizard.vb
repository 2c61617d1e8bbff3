' Dissolves the polygons of a chosen map layer into a new feature class, using a three-page
' wizard. On page one the user picks an input layer in cmbLay and an output name through
' cmdResultShape, which fills m_template. On page two the user moves editable fields from lst1
' into lst2, which become the dissolve fields. On entering page three, the fields left in lst1
' fill pFlexGrid, one row each with a merge rule that the lstOptions popup can change. Finish
' reads lst2 and the grid, checks the input class and its feature count, then calls
' PolygonGeneralizer.Shapes_Dissolve and adds any result to the focus map.
Option Explicit On
Imports App

Namespace JalneVik
Public Class DissolvePolygonsWizard
    ''' <summary>
    ''' Output dataset description filled by AppContext.GetPromptForName in cmdResultShape_Click.
    ''' FinishClick reads fullName, classReplace, locationPath, baseName and locationCategory from
    ''' it, so Finish relies on a name having been chosen; Dis_BttnStatus keeps Next off until
    ''' txtResult holds one.
    ''' </summary>
    Private m_template As AppContext.DatasetNameInfo
    Private m_pExtendEditFlag As Boolean = False
    ''' <summary>
    ''' Grid cell last clicked, set by FlexGrid_CellClick and written back by lstOptions_Click and
    ''' lstFields_Click; these hold no meaningful cell until a data row has been clicked.
    ''' </summary>
    Dim m_cellColumn As Integer
    Dim m_cellRow As Integer

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim colLayers As New Collection
        ' Layer names come back as a 1-based VB Collection, hence the loop from 1 to Count. A
        ' Nothing or empty result shows the same message and closes the form, skipping grid sizing
        ' and help text.
        colLayers = LayerLookup.GetLayerNames(ResourceLoader.ane(9171))
        If colLayers Is Nothing Then
            MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
        ElseIf colLayers.Count = 0 Then
            MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
        Else
            For i = 1 To colLayers.Count
                cmbLay.Items.Add(colLayers(i))
            Next
            ' Sizes are design pixel values multiplied by SharedDefinitions.DisplayScale; with a
            ' scale of 1.5 the name column becomes CInt(80*1.5)=120 pixels and the rule column
            ' CInt(170*1.5)=255.
            pFlexGrid.Columns(0).Width = CInt(80 * SharedDefinitions.DisplayScale)
            pFlexGrid.Columns(1).Width = CInt(170 * SharedDefinitions.DisplayScale)
            pFlexGrid.RowTemplate.Height = CInt(18 * SharedDefinitions.DisplayScale)
            pFlexGrid.ColumnHeadersHeight = CInt(20 * SharedDefinitions.DisplayScale)
            ' All three pages share page one's help text.
            WizardPage1.HelpText = ResourceLoader.ane(279149)
            WizardPage2.HelpText = WizardPage1.HelpText
            WizardPage3.HelpText = WizardPage1.HelpText
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub DissolvePolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.OpenHTMLHelp(Me.Handle.ToInt32, "DissolvePolygonsWizard.htm")
        End Select
    End Sub


    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim msg As MsgBoxResult
        ' Cancel asks for confirmation; answering No leaves the wizard on its current page.
        msg = MsgBox("Are you sure you want to stop the Current Operation?", vbQuestion + vbYesNo, "renroMex Results Message")
        If msg = vbYes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        HelpNative.OpenHTMLHelp(Me.Handle.ToInt32, "DissolvePolygonsWizard.htm")
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal landingPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Arriving on page two refreshes Next and Finish from the fields still in lst1. If every
        ' field was moved to dissolve, Next is off and Finish on, so page three is never reached.
        If landingPage Is WizardPage2 Then
            Call Dis_BttnStatus1()
            Exit Sub
        End If

        If landingPage Is WizardPage3 Then
            ' Grid rows are rebuilt from lst1 every time page three is entered, so rules chosen
            ' earlier are replaced by defaults after stepping back and returning.
            With pFlexGrid
                .RowCount = lst1.Items.Count
                Dim baseHeight As Double = pFlexGrid.Rows(0).Height
                Dim s As String
                Dim fName As String
                Dim sType As String
                For i As Integer = 0 To .RowCount - 1
                    fName = lst1.Items(i).ToString
                    .Rows(i).Cells(0).Value = fName
                    s = cmbLay.Text
                    ' The field type comes from LayerLookup.Layer_Field_Type for the current
                    ' layer. Types "ID" and "DATE" start with "ObjectID" and "Datestamp", the
                    ' first entries of the popup lists in FlexGrid_CellClick; any other type
                    ' string is shown as returned.
                    sType = LayerLookup.Layer_Field_Type(s, fName)
                    Select Case sType
                        Case "ID"
                            .Rows(i).Cells(1).Value = "ObjectID"
                        Case "DATE"
                            .Rows(i).Cells(1).Value = "Datestamp"
                        Case Else
                            .Rows(i).Cells(1).Value = sType
                    End Select
                    baseHeight += .Rows(i).Height
                Next
            End With

            ' Field_Status turns Finish on for page three.
            Call Field_Status()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim app As ESRI.ArcGIS.Framework.IApplication
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pSLayer As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim orglayer As ESRI.ArcGIS.Carto.IFeatureLayer

        'Dissolve
        Dim sWarnings As String
        Dim lstDFields As List(Of String)
        '---------------------------------
        Dim j As Integer
        Dim lstFields1 As Dictionary(Of String, String)
        Dim sFieldName As String
        Dim sMerge As String
        Dim ansr As Boolean
        Dim bAnswer As Boolean
        Dim dlgrslt As DialogResult
        Dim sTitle, layer_orig, layer_New As String
        '---------------------------------

        app = AppContext.MxApplication
        pDoc = app.Document
        pMap = pDoc.FocusMap


        '---------------------------------
        'Get Input Parameters
        Try
            sTitle = Me.Text
            layer_orig = cmbLay.Text     'Input Polygon
            ' fullName is the output name later passed to Shapes_Dissolve.
            layer_New = m_template.fullName   'Output Polygon

            ' When the template is flagged for replacement, the existing dataset must still be
            ' found at its location. Otherwise the failure is shown in red on the wizard's
            ' description label, txtResult is cleared and nothing is processed.
            If m_template.classReplace = True Then
                If Not AppContext.IsThere(m_template.locationPath, m_template.baseName, m_template.locationCategory) Then
                    Wizard1.labDescription.Text = "Processing of the Layer file " & m_template.fullName & " was not successful. Check location and re-run the wizard. You may have to check out if you current account have permission to write data into the Geodatabase."
                    Wizard1.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            'Get Selected Fields to Dissolve
            lstDFields = New List(Of String)
            ' Every item in lst2 becomes a dissolve field, whether selected or not.
            For j = 0 To lst2.Items.Count - 1
                lstDFields.Add(lst2.Items.Item(j).ToString)
            Next

            'Fields for outputfile from inputfile
            lstFields1 = New Dictionary(Of String, String)
            ' Each grid row maps a field name to its merge rule. Rows with an empty rule are left
            ' out, and a repeated name keeps its first rule.
            For j = 0 To pFlexGrid.RowCount - 1
                sFieldName = pFlexGrid.Rows(j).Cells(0).Value.ToString
                sMerge = pFlexGrid.Rows(j).Cells(1).Value.ToString
                If Len(sMerge) <> 0 Then
                    If Not lstFields1.ContainsKey(sFieldName) Then lstFields1.Add(sFieldName, sMerge)
                End If
            Next

            'Check the ability to write the shape
            Dim strUnknownError As String = String.Empty
            ' One result form is created up front for whichever exit path follows; each path
            ' disposes it.
            Dim frm As ResultLogoForm
            frm = New ResultLogoForm
            frm.Text = sTitle
            pSLayer = Nothing
            orglayer = LayerLookup.Layer_Input(layer_orig)
            Dim pFeatureClass1 As ESRI.ArcGIS.Geodatabase.IFeatureClass = orglayer.FeatureClass
            ' The input class must pass KeyTable.JoinFC_CheckAbilityToModifyTheStructure. On
            ' failure its message in strUnknownError is shown in the result form, placed 20 pixels
            ' up and left of the wizard, and the wizard closes without processing.
            If Not KeyTable.JoinFC_CheckAbilityToModifyTheStructure(pFeatureClass1, strUnknownError, Nothing) Then
                frm.ResultLabel.Text = strUnknownError
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Me.Owner
                frm.ShowDialog()
                frm.Dispose()


                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'Check the Number of feature lines
            sWarnings = "Process Warnings!!!!!!!!!!" & vbCrLf
            ' A header line is written through DialogHelper.WriteMsg before the threshold check.
            Call DialogHelper.WriteMsg(sWarnings, sTitle, True)
            ' The input feature count is passed with 100 to KeyTable.CalculateThreshold, and the
            ' result to CheckThreshold. A False answer prompts through NativeMethods.Answer, logs
            ' a message and a separator line, and closes the wizard without dissolving.
            bAnswer = KeyTable.CheckThreshold(KeyTable.CalculateThreshold(100, pFeatureClass1.FeatureCount(Nothing)))
            If bAnswer = False Then
                '
                ansr = NativeMethods.Answer(sTitle)
                sWarnings = ResourceLoader.ane(54127)
                Call DialogHelper.WriteMsg(sWarnings, sTitle, True)
                Call DialogHelper.WriteMsg("-------------------------------------------------------------------------------------------------------------", "", False)
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Shapes_Dissolve receives the input class, the output name, the dissolve field list
            ' and the field-to-rule map. A non-Nothing return is added to the focus map through
            ' LayerLookup.AddFeatLayer02.
            pSLayer = PolygonGeneralizer.Shapes_Dissolve(pFeatureClass1, layer_New, lstDFields, lstFields1)
            If Not pSLayer Is Nothing Then
                Call LayerLookup.AddFeatLayer02(pSLayer, pMap)
                frm.ResultLabel.Text = "Process did not generate any results." & vbCrLf
                sWarnings = ResourceLoader.ane(54127)
                Call DialogHelper.WriteMsg(sWarnings, sTitle, True)

                sWarnings = "-------------------------------------------------------------------------------------------------------------"
                Call DialogHelper.WriteMsg(sWarnings, "", False)

                ' The result form is placed at the wizard's top-left corner.
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left
                frm.Top = Me.Top
                frm.Owner = Me.Owner
                dlgrslt = frm.ShowDialog
                frm.Dispose()
                'End Script
                Me.Close()
                Me.Finalize()
            Else
                ' On a Nothing result the label shows strUnknownError if the structure check left
                ' a message there, otherwise a generic one.
                If strUnknownError = String.Empty Then
                    frm.ResultLabel.Text = "Process did not complete due to unknown issues."
                Else
                    frm.ResultLabel.Text = strUnknownError
                End If

                sWarnings = "Process did not complete."
                Call DialogHelper.WriteMsg(sWarnings, sTitle, True)

                sWarnings = "-------------------------------------------------------------------------------------------------------------"
                Call DialogHelper.WriteMsg(sWarnings, "", False)

                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left
                frm.Top = Me.Top
                frm.Owner = Me.Owner
                dlgrslt = frm.ShowDialog
                frm.Dispose()
                'End Script
                Me.Close()
                Me.Finalize()
            End If

        Catch ex As Exception
            ' Any exception in the steps above is reported in a message box, and the wizard stays
            ' open.
            MsgBox(Err.Description)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    'DISSOLVE
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Choosing a layer shows the output-name controls and reloads lst1 with that layer's
        ' fields. lst2 is emptied because its fields belonged to the previously chosen layer.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        Dim s As String
        s = cmbLay.Text
        Call Fill_Fields(s)
        lst2.Items.Clear()
        Call Dis_BttnStatus()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'get Description of the new shape file

        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Could not find Selected Orignal Shape File", MsgBoxStyle.OkOnly, "renroMex Results Message")
            Exit Sub
        End If

        ' get an output name and load the template into this form
        If AppContext.GetPromptForName("Output ploygon feature class:", m_template, Me) Then
            txtResult.Text = m_template.fullName
        Else
            ' cancelled from the name form; set output name to empty and exit
            txtResult.Text = String.Empty
        End If

        ' check the status of the OK button
        Call Dis_BttnStatus()
    End Sub

    Private Sub Fill_Fields(ByVal s As String)
        Dim f As ESRI.ArcGIS.Geodatabase.IField
        Dim flds As ESRI.ArcGIS.Geodatabase.IFields
        Dim fdsclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim inputlayer As ESRI.ArcGIS.Carto.IFeatureLayer
        ' Only editable fields are offered, excluding blob, geometry, object-ID and date types and
        ' any field named exactly "OBJECTID". The name test is a case-sensitive string comparison.
        inputlayer = LayerLookup.Layer_Input(s)
        fdsclass = inputlayer.FeatureClass

        flds = fdsclass.Fields
        ' lst1 is cleared first so that switching layers does not mix field lists.
        lst1.Items.Clear()
        Dim i As Integer
        For i = 0 To flds.FieldCount - 1
            f = flds.Field(i)
            If f.Editable = True Then
                If f.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob And f.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry And f.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID And f.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate Then
                    If f.Name <> "OBJECTID" Then
                        lst1.Items.Add(f.Name)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Page one rule: Next is on only when an input layer is chosen and the output name is
    ''' non-empty.
    ''' </summary>
    Private Sub Dis_BttnStatus()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' A selection in one list clears the selection in the other, so only one of cmd0 (to lst2) and
    ''' cmd1 (back to lst1) is enabled by a selection at a time.
    ''' </summary>
    Private Sub lst1_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst1.SelectedIndexChanged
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

    Private Sub lst2_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged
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

    Private Sub cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd0.Click
        Dim j As Integer
        ' Selected items are copied first, then removed walking from the end so that RemoveAt does
        ' not shift indexes still to be checked. For example, with items 1 and 3 selected,
        ' removing 3 first leaves item 1 at index 1.
        For j = 0 To lst1.Items.Count - 1
            If lst1.GetSelected(j) = True Then
                lst2.Items.Add(lst1.Items(j))
            End If
        Next

        For j = lst1.Items.Count - 1 To 0 Step -1
            If lst1.GetSelected(j) = True Then
                lst1.Items.RemoveAt(j)
            End If
        Next
        Call Dis_BttnStatus1()
    End Sub

    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim j As Integer
        ' Same copy-then-remove-backwards pattern as cmd0_Click, moving fields from lst2 back to
        ' lst1.
        For j = 0 To lst2.Items.Count - 1
            If lst2.GetSelected(j) = True Then
                lst1.Items.Add(lst2.Items(j))
            End If
        Next
        For j = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(j) = True Then
                lst2.Items.RemoveAt(j)
            End If
        Next

        Call Dis_BttnStatus1()
    End Sub

    ''' <summary>
    ''' Page two rule: when lst1 is empty, every field is a dissolve field and none is left to
    ''' merge, so Finish replaces Next. Otherwise Next leads to the merge grid and Finish is off.
    ''' </summary>
    Private Sub Dis_BttnStatus1()
        If lst1.Items.Count = 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Wizard1.CurrentPage.FinishEnabled = True

            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True
        Wizard1.CurrentPage.FinishEnabled = False
    End Sub

    Private Sub FlexGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        ' Any error while building the popup is caught and ignored, leaving the click with no
        ' further effect.
        Try
            ' Header clicks come with row -1 and are ignored.
            If e.RowIndex = -1 Then Exit Sub
            m_cellColumn = e.ColumnIndex
            m_cellRow = e.RowIndex
            Dim itmStr As String = pFlexGrid.Item(m_cellColumn, m_cellRow).Value.ToString
            lstOptions.Visible = False
            lstFields.Visible = False
            If m_cellRow > -1 Then
                lstOptions.Visible = False
                If m_cellColumn = 1 Then 'only for first column 
                    Dim rc As Rectangle = pFlexGrid.GetCellDisplayRectangle(m_cellColumn, m_cellRow, True)
                    Dim sFname As String = pFlexGrid.Item(0, m_cellRow).Value.ToString
                    Dim s As String = cmbLay.Text
                    Dim sFieldType As String = LayerLookup.Layer_Field_Type(s, sFname)

                    ' The popup's position adds the wizard, page and grid offsets to the cell
                    ' rectangle, so lstOptions opens over the clicked cell.
                    Dim xleft As Integer = Wizard1.Left + WizardPage3.Left + pFlexGrid.Left + rc.Left
                    Dim xTop As Integer = Wizard1.Top + WizardPage3.Top + pFlexGrid.Top + rc.Top
                    Dim cellSize As Size = pFlexGrid.Item(m_cellColumn, m_cellRow).Size
                    Dim cellWidth As Integer = cellSize.Width
                    Dim sizeSTS2() As String = {"ObjectID", ResourceLoader.ane(114681)}
                    Dim sizeSTS1() As String = {"Datestamp", ResourceLoader.ane(114705), ResourceLoader.ane(114690)}
                    ' DATE fields get three choices and ID fields two; any other type keeps
                    ' whatever DataSource lstOptions already had.
                    Select Case sFieldType
                        Case Is = "DATE"
                            lstOptions.DataSource = sizeSTS1
                        Case Is = "ID"
                            lstOptions.DataSource = sizeSTS2
                    End Select
                    Dim selHeight As Integer
                    ' Height is 15 per item, capped at 80 when there are more than five items, and
                    ' then scaled. For example, three items give 45, and at a 1.5 scale CInt(67.5)
                    ' gives 68.
                    If lstOptions.Items.Count > 5 Then
                        selHeight = 80
                    Else
                        selHeight = lstOptions.Items.Count * 15
                    End If
                    lstOptions.Location = New System.Drawing.Point(xleft, xTop)
                    lstOptions.Width = cellWidth
                    lstOptions.Height = CInt(selHeight * SharedDefinitions.DisplayScale)
                    ' The current cell value is preselected, so the popup opens on the existing
                    ' rule.
                    lstOptions.SelectedItem = itmStr
                    lstOptions.Visible = True
                End If
            End If
        Catch
        End Try

    End Sub


    Private Sub lstOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOptions.Click
        ' The chosen text goes into the cell recorded by FlexGrid_CellClick, and then Field_Status
        ' enables Finish.
        pFlexGrid.Item(m_cellColumn, m_cellRow).Value = lstOptions.Text
        lstOptions.Visible = False
        Call Field_Status()

    End Sub

    Private Sub lstFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.Click
        ' Same write-back as lstOptions_Click, but from the lstFields popup.
        pFlexGrid.Item(m_cellColumn, m_cellRow).Value = lstFields.Text
        lstFields.Visible = False
        Call Field_Status()
    End Sub

    ''' <summary>
    ''' Reads each row's name and rule cells and then enables Finish on the current page.
    ''' </summary>
    Private Sub Field_Status()
        Dim sPair As String
        Dim sName As String
        For i As Integer = 0 To pFlexGrid.Rows.Count - 1
            sPair = pFlexGrid.Item(1, i).Value.ToString
            sName = pFlexGrid.Item(0, i).Value.ToString

        Next
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
