' Builds a new feature class from a delimited text file and adds it to the focus map of the host
' application. The user picks a source file, a geometry type from TypeCombo, an output dataset
' through GF_DefineDataName and, optionally, a spatial reference. With AttachCheck set, the header
' line and the first data line are parsed into FieldGrid, where names, types, lengths and scales
' can be edited. On Finish, the grid is read back into a name-to-definition dictionary and a table
' type is chosen by counting separators. These values are passed to BufferBuilder.GenerateTable,
' and a non-Nothing result is loaded into the map. Handlers share state through the form fields:
' m_pCurData, m_pSpatialRef, and flxRow, flxColumn, cellText and cellType. A grid click sets the
' last four, and the pop-up lists and key filters read them.
Imports System.IO
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App
Imports App.ResourceLoader

Namespace JalneVik
Public Class GenerateWizard

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        ' The geometry choices are added in a fixed order. Later code compares TypeCombo.Text
        ' against these same strings and passes that text to GenerateTable, so the item texts
        ' carry the meaning, not their indexes.
        TypeCombo.Items.Add(GetETString(9338))
        TypeCombo.Items.Add(GetETString(9171))
        Dim iItemIndex As Integer
        iItemIndex = TypeCombo.Items.Add(GetETString(16459))
        TypeCombo.Items.Add(GetETString(97994))
        Dim iItemIndexAddress As Integer
        iItemIndexAddress = TypeCombo.Items.Add(GetETString(81293))
        Dim iItemIndexAddress2 As Integer
        iItemIndexAddress2 = TypeCombo.Items.Add(GetETString(97896))
        TypeCombo.Items.Add(GetETString(97934))
        TypeCombo.Items.Add(GetETString(97968))
        Dim iItemIndexInt As Integer
        iItemIndexInt = TypeCombo.Items.Add(GetETString(97915))
        Dim iItemIndexLng As Integer
        iItemIndexLng = TypeCombo.Items.Add(GetETString(97951))
        Dim iItemIndexText As Integer
        iItemIndexText = TypeCombo.Items.Add(GetETString(97981))
        ' Grid sizes are design pixels multiplied by DisplayScale. At a scale of 1.5, column 0
        ' becomes 150 px, columns 1 to 3 become 75 px, rows 27 px and the header 30 px.
        FieldGrid.Columns.Item(0).Width = CInt(100.0F * SharedDefinitions.DisplayScale)
        FieldGrid.Columns.Item(1).Width = CInt(50.0F * SharedDefinitions.DisplayScale)
        FieldGrid.Columns.Item(2).Width = CInt(50.0F * SharedDefinitions.DisplayScale)
        FieldGrid.Columns.Item(3).Width = CInt(50.0F * SharedDefinitions.DisplayScale)
        FieldGrid.RowTemplate.Height = CInt(18.0F * SharedDefinitions.DisplayScale)
        FieldGrid.ColumnHeadersHeight = CInt(20.0F * SharedDefinitions.DisplayScale)
        ' Both pages show the same help text, so changing the source page text also changes the
        ' fields page.
        Me.SourcePage.HelpText = GetETString(244943)
        Me.FieldsPage.HelpText = Me.SourcePage.HelpText
    End Sub

    ''' <summary>
    ''' Output dataset description set up by GF_DefineDataName in cmdResultShape_Click.
    ''' Wizard_FinishClick reads its fullName, classReplace, locationPath, baseName and
    ''' locationCategory.
    ''' </summary>
    Private m_pCurData As AppContext.DatasetNameInfo
    Private m_bOpen As Boolean = False
    ''' <summary>
    ''' Stays Nothing until ReferenceButton_Click sets it, and GenerateTable receives whatever value
    ''' it holds at Finish.
    ''' </summary>
    Dim m_pSpatialRef As ISpatialReference = Nothing
    Dim m_pWb As Object

    ''' <summary>
    ''' Column and row of the last clicked grid cell. OptionsList_Click and FieldsList_Click write
    ''' into this cell, and AllowCertainChars picks its key rule from flxColumn.
    ''' </summary>
    Private flxColumn As Integer
    Private flxRow As Integer
    ''' <summary>
    ''' Field name and type text of the row last clicked. An empty name blocks editing of columns 2
    ''' and 3, and the type decides whether column 3 accepts digits.
    ''' </summary>
    Private cellText As String = String.Empty
    Private cellType As String = String.Empty

    Private Sub GenerateWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                HelpNative.ShowHelpDocByFormName(Me.Handle.ToInt32, GetETString(244525))
        End Select
    End Sub

    Private Sub Wizard_HelpClick() Handles Wizard.HelpClick
        HelpNative.ShowHelpDocByFormName(Me.Handle.ToInt32, GetETString(244525))
    End Sub

    Private Sub Wizard_CancelClick() Handles Wizard.CancelClick
        ' Cancel closes only after a Yes answer, and No leaves every entered value in place.
        If MsgBox(GetETString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetETString(203440)) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard.OnMoveNext
        ' Finish is enabled as soon as the fields page is reached, so the generated grid can be
        ' accepted without any edit.
        If nextPage Is FieldsPage Then
            FinishEnabled()
        End If
    End Sub

    ''' <summary>
    ''' Gathers every wizard setting, builds the table with GenerateTable, loads the result into the
    ''' focus map and reports the outcome in a modal ResultLogoForm before closing the wizard.
    ''' </summary>
    Private Sub Wizard_FinishClick() Handles Wizard.FinishClick
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap
        Try
            Dim formText As String = Me.Text
            Dim geotype As String
            Dim sourcepath As String
            Dim pFeatCls As IFeatureClass
            Dim tableName As String
            Dim sMessage As String
            Dim sCaption As String
            Dim bFlg As Boolean
            geotype = TypeCombo.Text
            sourcepath = txtSource.Text
            tableName = m_pCurData.fullName
            ' When the chosen output replaces an existing table, that table must still exist.
            ' Otherwise the error shows in red in the description label and txtResult is cleared.
            ' This stops the build, and Next stays disabled on the next UpdateNextEnabled call.
            If m_pCurData.classReplace Then
                If AppContext.ReplaceTableExist(m_pCurData.locationPath, m_pCurData.baseName, m_pCurData.locationCategory) = False Then
                    Wizard.labDescription.Text = GetETString(203465) & m_pCurData.fullName & GetETString(203500)
                    Wizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' CloseCheck is shown only for some geometry types, but its Checked state is passed
            ' as-is for every type.
            Dim Multifile As Boolean = CloseCheck.Checked
            ' The table type is recomputed from the file at Finish, so edits made to the file
            ' after AttachCheck was ticked are taken into account here.
            Dim TableTypeValue As String = GetTableTypeValue(txtSource.Text)
            Dim FieldDictionary As New Dictionary(Of String, String)
            Dim IsRename As Boolean
            IsRename = AttachCheck.Checked
            ' The grid is read only when AttachCheck is ticked. If reading fails, a message is
            ' shown and the build goes on with IsRename False and a Nothing dictionary.
            If IsRename = True Then
                FieldDictionary = GetFieldDictionary()
                If FieldDictionary Is Nothing Then
                    sMessage = GetETString(244564)
                    sCaption = GetETString(244671)
                    bFlg = False
                    DialogHelper.gf_PopMessagebox(sMessage, sCaption, bFlg)
                    IsRename = False
                End If
            End If
            Dim returnMsg As String = String.Empty
            Dim resultForm As New ResultLogoForm
            resultForm.Text = formText
            ' A message with bFlg True is shown before the build, and each outcome ends with the
            ' GetETString(54036) message with bFlg False. The Catch block also issues that closing
            ' call, so an exception during the build still sends it.
            sMessage = GetETString(155480)
            bFlg = True
            DialogHelper.gf_PopMessagebox(sMessage, formText, bFlg)
            ' GenerateTable signals failure by returning Nothing. Only a non-Nothing class is
            ' added to the focus map.
            pFeatCls = BufferBuilder.GenerateTable(sourcepath, tableName, geotype, Multifile, IsRename, FieldDictionary, TableTypeValue, m_pSpatialRef)
            If Not pFeatCls Is Nothing Then
                LayerLookup.LoadFeatureClassToMap(pFeatCls, pMap)
                resultForm.ResultLabel.Text = GetETString(137087)
                sMessage = GetETString(54127)
                bFlg = True
                DialogHelper.gf_PopMessagebox(sMessage, formText, bFlg)
                sMessage = GetETString(54036)
                sCaption = ""
                bFlg = False
                DialogHelper.gf_PopMessagebox(sMessage, sCaption, bFlg)
            Else
                If returnMsg = String.Empty Then
                    resultForm.ResultLabel.Text = GetETString(203690)
                Else
                    resultForm.ResultLabel.Text = returnMsg
                End If
                sMessage = GetETString(54021)
                bFlg = True
                DialogHelper.gf_PopMessagebox(sMessage, formText, bFlg)
                sMessage = GetETString(54036)
                sCaption = ""
                bFlg = False
                DialogHelper.gf_PopMessagebox(sMessage, sCaption, bFlg)
            End If
            ' The result form opens at the wizard's top-left corner with the wizard's owner. It is
            ' shown modally and disposed before the wizard closes.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner

            Dim bhelp As DialogResult
            bhelp = resultForm.ShowDialog
            resultForm.Dispose()

            Me.Close()
            Me.Finalize()
            Return
        Catch ex As Exception
            ' On any exception the closing message is sent and the exception text is shown. The
            ' wizard stays open, so the user can change settings and press Finish again.
            DialogHelper.gf_PopMessagebox(GetETString(54036), "", False)
            MsgBox(ex.Message)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output name is only asked for after a source file is chosen.
        If txtSource.Text = String.Empty Then
            MsgBox(GetETString(244708), MsgBoxStyle.OkOnly, GetETString(148))
            Exit Sub
        End If
        Dim pDataType As String = GetETString(244767)
        ' A True result means m_pCurData now describes the output, and its full name is shown.
        ' False clears the box, which keeps Next disabled.
        If AppContext.GF_DefineDataName(pDataType, m_pCurData, Me) = True Then
            txtResult.Text = m_pCurData.fullName
        Else
            txtResult.Text = String.Empty
        End If
        UpdateNextEnabled()
    End Sub

    ''' <summary>
    ''' Enables Next on the current page only when a source file, a geometry type and an output name
    ''' are all present. The checks run in that order, and the first missing one disables Next.
    ''' </summary>
    Private Sub UpdateNextEnabled()
        If txtSource.Text = String.Empty Then
            Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If TypeCombo.SelectedIndex < 0 Then
            Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard.CurrentPage.NextEnabled = False
        Else
            Wizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtBox As TextBox = sender
        ' pf_CheckTBKeyPress returning True marks the key as handled, and the key is then dropped.
        e.Handled = NativeMethods.pf_CheckTBKeyPress(txtBox, e.KeyChar, False)
    End Sub

    Private Sub FieldGrid_CellContentClick(ByVal sender As Object, ByVal e As System.EventArgs)
        FinishEnabled()
    End Sub

    Private Sub FinishEnabled()
        Wizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' A click on a data row records the cell and the row's name and type. It hides both pop-up
    ''' lists, and in column 1 opens OptionsList over the cell with the current type selected. The
    ''' Catch block ignores any failure while placing the list.
    ''' </summary>
    Private Sub FieldGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FieldGrid.CellClick
        Try
            ' Header clicks arrive with RowIndex -1 and have no row to read.
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            Dim rect As System.Drawing.Rectangle
            Dim cellLeft As Integer
            Dim cellTop As Integer
            cellLeft = Me.Wizard.Left + Me.FieldsPage.Left + FieldGrid.Left + rect.Left
            cellTop = Me.Wizard.Top + Me.FieldsPage.Top + FieldGrid.Top + rect.Top
            Dim w As Integer
            Dim itemvalue As String
            itemvalue = String.Empty
            ' These four type strings are also compared in OptionsList_Click, AllowCertainChars,
            ' AttachCheck_Click and GetFieldDictionary. The fourth is the only one that keeps a
            ' scale value.
            Dim selectItem(3) As String
            selectItem(0) = GetETString(68420)
            selectItem(1) = GetETString(68455)
            selectItem(2) = GetETString(68446)
            selectItem(3) = GetETString(68433)
            flxColumn = e.ColumnIndex
            flxRow = e.RowIndex
            ' The name and type are only replaced when the cell holds a value. Otherwise they keep
            ' the values from the previous click or from AttachCheck_Click.
            If Not FieldGrid.Rows(flxRow).Cells(0).Value Is Nothing Then
                cellText = FieldGrid.Rows(flxRow).Cells(0).Value.ToString
            End If
            If Not FieldGrid.Rows(flxRow).Cells(1).Value Is Nothing Then
                cellType = FieldGrid.Rows(flxRow).Cells(1).Value.ToString
            End If
            itemvalue = String.Empty
            If Not FieldGrid.Rows(flxRow).Cells(flxColumn).Value Is Nothing Then
                itemvalue = FieldGrid.Rows(flxRow).Cells(flxColumn).Value.ToString
            End If
            Me.OptionsList.Visible = False
            Me.FieldsList.Visible = False
            ' A row without a field name gets no pop-up, so new empty rows cannot be typed through
            ' the list.
            If Len(Trim(cellText)) = 0 Then
                Exit Sub
            End If
            If flxRow > -1 Then
                Me.OptionsList.Visible = False
                rect = FieldGrid.GetCellDisplayRectangle(flxColumn, flxRow, True)
                ' The screen position adds the left and top offsets of the wizard, the fields
                ' page, the grid and the cell's display rectangle, so the list lands over the
                ' clicked cell.
                cellLeft = Me.Wizard.Left + Me.FieldsPage.Left + FieldGrid.Left + rect.Left
                cellTop = Me.Wizard.Top + Me.FieldsPage.Top + FieldGrid.Top + rect.Top
                w = FieldGrid(flxColumn, flxRow).Size.Width
                If flxColumn = 1 Then
                    OptionsList.DataSource = selectItem
                    Dim num As Integer
                    ' The height is 15 px per item, scaled by DisplayScale. With four items at a
                    ' scale of 1.25, this gives 60 and then 75 px.
                    num = (OptionsList.Items.Count * 15)
                    OptionsList.Location = New System.Drawing.Point(cellLeft, cellTop)
                    OptionsList.Width = w
                    OptionsList.Height = CInt(num * SharedDefinitions.DisplayScale)
                    OptionsList.SelectedItem = itemvalue
                    OptionsList.Visible = True
                ElseIf flxColumn = 2 Then
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub OptionsList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsList.Click
        ' Writes the chosen type into the remembered cell. For the first three types, column 3 is
        ' cleared because those types carry no scale in GetFieldDictionary.
        FieldGrid.Rows(flxRow).Cells(flxColumn).Value = OptionsList.Text
        If OptionsList.Text = GetETString(68420) Or OptionsList.Text = GetETString(68455) Or OptionsList.Text = GetETString(68446) Then
            FieldGrid.Rows(flxRow).Cells(3).Value = String.Empty
        End If
        OptionsList.Visible = False
        FinishEnabled()
    End Sub

    Private Sub FieldsList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldsList.Click
        ' The chosen entry is written into the cell remembered from the last CellClick.
        FieldGrid.Rows(flxRow).Cells(flxColumn).Value = FieldsList.Text
        FieldsList.Visible = False
        FinishEnabled()
    End Sub

    Private Sub FieldGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles FieldGrid.EditingControlShowing
        If TypeOf e.Control Is TextBox Then  '// check to see if the editor is a textbox. 
            Dim tb As TextBox = e.Control
            RemoveHandler tb.KeyPress, AddressOf AllowCertainChars 'prevent possibly adding the event more than once 
            ' Every TextBox editor gets the same handler, and which rule applies is decided at key
            ' time from flxColumn.
            AddHandler tb.KeyPress, AddressOf AllowCertainChars
        End If
    End Sub

    ''' <summary>
    ''' Filters keys typed into a grid cell; setting e.Handled to True drops the key. Columns 0 and
    ''' 1 use the field-name check. Column 2 takes integer input only when the row has a name.
    ''' Column 3 also needs the row's type to be GetETString(70677) or GetETString(68433). The
    ''' column is flxColumn from the last CellClick, not from the cell now being edited.
    ''' </summary>
    Private Sub AllowCertainChars(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtField As TextBox = sender
        Dim c As Char = e.KeyChar
        If flxColumn = 0 Then
            e.Handled = NativeMethods.pf_CheckDataFieldKeyPress(txtField, c)
        ElseIf flxColumn = 2 Then
            If Len(Trim(cellText)) = 0 Then
                e.Handled = True
            Else
                e.Handled = NativeMethods.pf_CheckDataINTKeyPress(txtField, c)
            End If
        ElseIf flxColumn = 3 Then
            If Len(Trim(cellText)) = 0 Then
                e.Handled = True
                Exit Sub
            End If
            If cellType = GetETString(70677) Or cellType = GetETString(68433) Then
            Else
                e.Handled = True
                Exit Sub
            End If
            e.Handled = NativeMethods.pf_CheckDataINTKeyPress(txtField, c)
        ElseIf flxColumn = 1 Then
            e.Handled = NativeMethods.pf_CheckDataFieldKeyPress(txtField, c)

        End If
    End Sub

    Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click

        ' An empty path from the chooser means the dialog gave no file, and the output controls
        ' stay as they were.
        txtSource.Text = AppContext.pf_chooseBasePath(GetETString(244800), Me)

        If txtSource.Text <> String.Empty Then
            PreviewButton.Enabled = True
            Me.ResultLabel.Visible = True
            ' A new source resets the geometry type to the first item added in the constructor.
            TypeCombo.Text = GetETString(9338)
            Me.ReferenceGroup.Visible = True
            Me.TypeCombo.Visible = True
            Me.ShapeLabel.Visible = True
            Me.txtResult.Visible = True
            Me.cmdResultShape.Visible = True
        Else
            PreviewButton.Enabled = False
        End If
        ' Next is re-evaluated after every source change, because a cleared source disables it.
        UpdateNextEnabled()
    End Sub

    Private Sub TypeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeCombo.SelectedIndexChanged
        ' These are the second, seventh and tenth items added in the constructor. A hidden
        ' CloseCheck keeps its Checked state, which Wizard_FinishClick still reads.
        If TypeCombo.Text = GetETString(9171) Or TypeCombo.Text = GetETString(97934) Or TypeCombo.Text = GetETString(97951) Then
            Me.CloseCheck.Visible = True
        Else
            Me.CloseCheck.Visible = False
        End If
        UpdateNextEnabled()
    End Sub

    Private Sub PreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewButton.Click
        Dim previewDialog As New PreviewForm
        ' The preview dialog is modal and is disposed as soon as it closes.
        previewDialog.PreviewTextBox.Text = GetTextTxt(txtSource.Text)
        previewDialog.ShowDialog()
        previewDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Returns up to the first 26 lines of the file, starting at the first non-empty line, each
    ''' followed by the GetETString(130926) text. A missing file shows a message and gives an empty
    ''' result, and any exception also gives an empty result.
    ''' </summary>
    Private Function GetTextTxt(ByVal filepath As String) As String
        Dim preview As String = String.Empty
        Dim i As Integer
        Try
            ' Create an instance of StreamReader to read from a file.
            If AppServices.ComputerInstance.FileSystem.FileExists(filepath) = True Then

                Dim row As String
                Using sr As TextReader = New StreamReader(filepath)

                ' Read and display the lines from the file until the end 
                ' of the file is reached.
                row = sr.ReadLine()
                ' Leading blank lines are skipped. Len of Nothing is 0, so the Not Nothing test is
                ' what ends the loop at end of file, after the all-blank message.
                If Len(row) = 0 Then
                    Do While Len(row) = 0 And Not row Is Nothing
                        row = sr.ReadLine
                        If row Is Nothing Then
                            MsgBox(GetETString(244831))
                            GetTextTxt = ""
                        End If
                    Loop
                End If
                ' With i from 0 to 25, at most 26 lines are added. For a file holding "a" and "b",
                ' the result is "a", separator, "b", separator, then one more separator. The final
                ' Nothing row adds an empty string before the loop exits.
                For i = 0 To 25
                    preview = preview + row + GetETString(130926)
                    If row Is Nothing Then
                        Exit For
                    End If
                    row = sr.ReadLine
                Next
                End Using

            Else
                MsgBox(GetETString(244886))
                GetTextTxt = ""
            End If
            ' This assignment overwrites the earlier empty-string results. In those cases preview
            ' is still empty, so the value returned is empty too.
            GetTextTxt = preview
        Catch ex As Exception
            GetTextTxt = String.Empty
        End Try
    End Function

    Private Sub ReferenceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceButton.Click
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        ' The dialog starts from the focus map's spatial reference, and from
        ' UnknownCoordinateSystem when the map has none.
        Dim pCurSpatialRef As ISpatialReference = pMap.SpatialReference

        Try

            If pCurSpatialRef Is Nothing Then

                pCurSpatialRef = New UnknownCoordinateSystem
            End If
            ' The starting reference's XY, Z and M precision flags and the form handle are passed
            ' on. A non-Nothing result becomes the output reference and its name is shown.
            m_pSpatialRef = NativeMethods.CreateSpatialReference(pCurSpatialRef, pCurSpatialRef.HasXYPrecision, pCurSpatialRef.HasZPrecision, pCurSpatialRef.HasMPrecision, Me.Handle.ToInt32)
            If Not m_pSpatialRef Is Nothing Then
                Me.ReferenceLabel.Text = m_pSpatialRef.Name
            Else
                ' When no reference comes back, the starting reference is kept and the label is
                ' left unchanged.
                m_pSpatialRef = pCurSpatialRef
            End If
            UpdateNextEnabled()

        Catch ex As Exception
            MsgBox(GetETString(213450) + ex.Message)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Chooses one of three table-type strings by letting up to 101 leading lines vote. Each line
    ''' is cleaned and split on three separator strings, and the separator with the most occurrences
    ''' earns the vote. A missing file, an all-blank file or any exception returns
    ''' GetETString(99569).
    ''' </summary>
    Private Function GetTableTypeValue(ByVal filepath As String) As String
        Dim xlsVotes As Integer
        ' Create an instance of StreamReader to read from a file.
        Dim Getfile As New FileInfo(filepath)
        Try
            If Getfile.Exists Then
                Using sr As StreamReader = Getfile.OpenText
                Dim line As String

                line = sr.ReadLine()
                If Len(line) = 0 Then
                    ' Leading blank lines are skipped. Reaching end of stream while skipping
                    ' returns GetETString(99569).
                    Do While Len(line) = 0 And Not sr.EndOfStream
                        line = sr.ReadLine
                        If sr.EndOfStream Then
                            Return GetETString(99569)
                        End If
                    Loop
                End If

                Dim dbfVotes As Integer = 0
                Dim txtVotes As Integer = 0
                Dim row As Integer = 0

                For row = 0 To 100

                    ' The loop stops once the stream is at its end, and the line just read is not
                    ' counted.
                    If sr.EndOfStream Then
                        Exit For
                    End If

                    line = NativeMethods.CleanData(line)

                    Dim Tableline() As String
                    Tableline = Split(line, GetETString(66455))
                    ' UBound of a Split result equals the number of separators found. For example,
                    ' three separators give UBound 3, and none gives 0.
                    Dim dbfcount As Long = UBound(Tableline)

                    Tableline = Split(line, GetETString(67119))
                    Dim txtcount As Long = UBound(Tableline)

                    Tableline = Split(line, GetETString(75205))
                    Dim xlscount As Long = UBound(Tableline)

                    ' A line with none of the three separators casts no vote. When the system
                    ' separator symbol equals the first separator, that count is zeroed. For
                    ' example, counts 2,0,0 become 0,0,0 and the vote then falls to the third
                    ' type.
                    If Not (dbfcount = 0 And txtcount = 0 And xlscount = 0) Then
                        If NativeMethods.GetSepSmbl() = GetETString(66455) Then
                            dbfcount = 0
                        End If
                        ' The largest count wins, and ties go toward the third type. Counts 3,1,0
                        ' vote for the first type, 2,0,2 for the third and 0,4,4 for the third.
                        If dbfcount > txtcount Then
                            If dbfcount > xlscount Then
                                dbfVotes = dbfVotes + 1
                            Else
                                xlsVotes = xlsVotes + 1
                            End If
                        ElseIf txtcount > xlscount Then
                            txtVotes = txtVotes + 1
                        Else
                            xlsVotes = xlsVotes + 1
                        End If
                    End If

                    line = sr.ReadLine
                Next
                ' The first type needs strictly more votes than both others, and the second
                ' strictly more than the third. Any other outcome, ties included, returns
                ' GetETString(172824).
                If dbfVotes > txtVotes Then
                    If dbfVotes > xlsVotes Then
                        Return GetETString(99569)
                    Else
                        Return GetETString(172824)
                    End If
                ElseIf txtVotes > xlsVotes Then
                    Return GetETString(99580)
                Else
                    Return GetETString(172824)
                End If
                End Using
            End If
            Return GetETString(99569)
        Catch
            Return GetETString(99569)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first line and passes the line after it back through sampleLine, both cleaned. A
    ''' missing file or an error returns String.Empty.
    ''' </summary>
    Private Function GetTable(ByVal filepath As String, ByRef sampleLine As String) As String
        ' Create an instance of StreamReader to read from a file.
        Dim Getfile As New FileInfo(filepath)
        Try
            If Getfile.Exists Then
                Using sr As StreamReader = Getfile.OpenText
                Dim line As String
                line = sr.ReadLine()
                ' Leading blank lines are skipped. An all-blank file returns String.Empty and
                ' leaves sampleLine unset.
                If Len(line) = 0 Then
                    Do While Len(line) = 0 And Not sr.EndOfStream
                        line = sr.ReadLine
                    Loop
                    If Len(line) = 0 Then
                        Return String.Empty
                    End If
                End If
                ' The sample is the line right after the header, with no blank-line skipping. At
                ' end of file ReadLine gives Nothing.
                sampleLine = sr.ReadLine()
                line = NativeMethods.CleanData(line)
                sampleLine = NativeMethods.CleanData(sampleLine)
                Return line
                End Using
            End If
            Return String.Empty
        Catch
            Return String.Empty

        End Try
    End Function

    ''' <summary>
    ''' Ticking the box parses the header and the sample line and fills FieldGrid with one row per
    ''' field, with a type guessed from the sample value. Unticking hides the grid but keeps its
    ''' rows. Wizard_FinishClick reads the grid only while the box is ticked.
    ''' </summary>
    Private Sub AttachCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachCheck.Click
        Dim oField As String = String.Empty
        Dim sepString As String = NativeMethods.GetSepSmbl()
        Dim FieldDictionary As Dictionary(Of String, String)
        Dim tableType As String
        Dim headerLine As String
        Dim orow As Integer
        If AttachCheck.Checked = True Then
            tableType = GetTableTypeValue(txtSource.Text)
            ' The table type from GetTableTypeValue decides which separator GetFieldDictionary
            ' splits on.
            headerLine = GetTable(txtSource.Text, oField)
            ' GetTable returns the header line and passes the sample line back through oField.
            FieldDictionary = GetFieldDictionary(headerLine, oField, tableType)
            If Not FieldDictionary Is Nothing Then
                ' The rows are cleared first, so orow counts from 0 in step with the added rows.
                FieldGrid.Rows.Clear()
                orow = 0
                Dim newRowIndex As Integer
                Dim sName As String
                Dim sValue As String
                For Each ItemData As String In FieldDictionary.Keys
                    newRowIndex = FieldGrid.Rows.Add
                    sName = ItemData
                    sValue = FieldDictionary(ItemData)

                    ' The placeholder value marks a field whose sample could not be paired, and it
                    ' gets the first type with the default length.
                    If sValue = GetETString(244915) Then
                        ' The shared cellType field is reused as scratch here. After the loop it
                        ' holds the last row's type until the next CellClick.
                        cellType = GetETString(68420)
                        FieldGrid.Item(2, orow).Value = GetETString(213523)
                    ElseIf IsNumeric(sValue) Then
                        ' A numeric sample containing the separator symbol from GetSepSmbl gets
                        ' the fourth type with scale 2. Digits-only samples longer than 5
                        ' characters get the third type. For example, "123456" gives the third
                        ' type and "42" the second, which uses a different length.
                        If InStr(sValue, sepString) > 0 Then
                            cellType = GetETString(68433)
                            FieldGrid.Item(3, orow).Value = 2
                            FieldGrid.Item(2, orow).Value = GetETString(213523)
                        ElseIf Len(sValue) > 5 Then
                            cellType = GetETString(68446)
                            FieldGrid.Item(2, orow).Value = GetETString(213523)
                        Else
                            cellType = GetETString(68455)
                            FieldGrid.Item(2, orow).Value = GetETString(132644)
                        End If
                    Else
                        cellType = GetETString(68420)
                        FieldGrid.Item(2, orow).Value = GetETString(213523)

                    End If
                    FieldGrid.Item(0, orow).Value = sName
                    FieldGrid.Item(1, orow).Value = cellType
                    orow = orow + 1
                Next
            Else
                ' A parse failure unticks the box and leaves the grid as it was.
                AttachCheck.Checked = False
                Exit Sub
            End If
            labFields.Visible = True
            FieldGrid.Visible = True
        Else
            labFields.Visible = False
            FieldGrid.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Maps each header name to its sample value, keyed by a shortened name that is unique within
    ''' the dictionary. If the header and sample split into different counts, every value becomes
    ''' the GetETString(244915) placeholder. Any exception, including a name still taken after 98
    ''' suffixes, returns Nothing.
    ''' </summary>
    Friend Function GetFieldDictionary(ByVal headerLine As String, ByVal ofield As String, ByVal tabletype As String) As Dictionary(Of String, String)
        Dim IsRename As Boolean
        Dim rowcount As Integer
        Dim i As Long
        Dim FieldDictionary As New Dictionary(Of String, String)
        Try
            Dim fieldarray() As String
            Dim fieldtypearray() As String
            ' The first two table-type strings pick their own separator, and any other value uses
            ' the third.
            If tabletype = GetETString(99569) Then
                fieldarray = Split(headerLine, GetETString(66455))
                fieldtypearray = Split(ofield, GetETString(66455))
            ElseIf tabletype = GetETString(99580) Then
                fieldarray = Split(headerLine, GetETString(67119))
                fieldtypearray = Split(ofield, GetETString(67119))
            Else
                fieldarray = Split(headerLine, GetETString(75205))
                fieldtypearray = Split(ofield, GetETString(75205))
            End If
            If UBound(fieldarray) <> UBound(fieldtypearray) Then
                IsRename = False
            Else
                IsRename = True
            End If
            For rowcount = 0 To UBound(fieldarray)
                '判断是否需要重命名
                Dim fname As String
                Dim subfname1 As String
                fname = fieldarray(rowcount)
                fname = NativeMethods.CleanData(fname)
                ' Names over 10 characters are cut to 10, and the GetETString(67186) text is
                ' replaced. A clash retries with the first 8 characters plus 1, 2, ... 98. For
                ' example, "ABCDEFGHIJKL" and "ABCDEFGHIJXY" become "ABCDEFGHIJ" and "ABCDEFGH1"
                ' when they contain no GetETString(67186) text.
                If Len(fname) > 10 Then
                    subfname1 = Strings.Left(fname, 10)
                    If InStr(subfname1, GetETString(67186)) Then
                        subfname1 = Replace(subfname1, GetETString(67186), GetETString(67122))
                    End If
                    If FieldDictionary.ContainsKey(subfname1) Then
                        i = 1
                        While FieldDictionary.ContainsKey(subfname1)
                            subfname1 = Replace(Strings.Left(fname, 8), GetETString(67186), GetETString(67122)) & i
                            i = i + 1
                            If i > 98 Then
                                Exit While
                            End If
                        End While
                    End If
                Else
                    ' Three upper-cased names are replaced before truncation. Two of them map to
                    ' the same GetETString(99263), so those two still collide and get a numeric
                    ' suffix.
                    If UCase(fname) = GetETString(169062) Then
                        fname = GetETString(99263)
                    ElseIf UCase(fname) = GetETString(66517) Then
                        fname = GetETString(99263)
                    ElseIf UCase(fname) = GetETString(169051) Then
                        fname = GetETString(244926)
                    End If

                    If Len(fname) > 8 Then
                        fname = Strings.Left(fname, 8)
                    End If
                    subfname1 = fname
                    If InStr(subfname1, GetETString(67186)) Then
                        subfname1 = Replace(subfname1, GetETString(67186), GetETString(67122))
                    End If

                    ' A clash on a short name appends 1, 2, ... 98 to the whole replaced name. For
                    ' example, a second "ID" becomes "ID1".
                    If FieldDictionary.ContainsKey(subfname1) Then
                        i = 1
                        While FieldDictionary.ContainsKey(subfname1)
                            subfname1 = Replace(fname, GetETString(67186), GetETString(67122)) & i
                            i = i + 1
                            If i > 98 Then
                                Exit While
                            End If
                        End While
                    End If
                End If
                If IsRename = True Then
                    ' When the counts differ, the placeholder is stored instead of the sample
                    ' value. This avoids indexing past the end of fieldtypearray.
                    FieldDictionary.Add(subfname1, fieldtypearray(rowcount))
                Else
                    FieldDictionary.Add(subfname1, GetETString(244915))
                End If
            Next
            Return FieldDictionary
        Catch
            Return Nothing
        Finally
            ' Return has already taken the dictionary reference, so clearing the local here does
            ' not affect what the caller receives.
            FieldDictionary = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads FieldGrid into a dictionary of name to "type, length, scale", joined by
    ''' GetETString(66455). A row without a name shows a message and returns Nothing. A missing type
    ''' or a non-numeric length or scale throws, which also returns Nothing.
    ''' </summary>
    Private Function GetFieldDictionary() As Dictionary(Of String, String)
        Dim cellName As String
        Dim rowIndex As Integer
        Dim msgText As String = String.Empty
        Dim FieldDictionary As New Dictionary(Of String, String)
        Try
            msgText = String.Empty
            Dim fieldInfo As String
            Dim fieldType As String
            Dim fieldLength As String
            Dim fieldScale As String
            Dim sMessage As String
            Dim sCaption As String
            Dim bFlg As Boolean
            For rowIndex = 0 To FieldGrid.RowCount - 1
                If FieldGrid.Rows(rowIndex).Cells(0).Value Is Nothing Then
                    MsgBox(GetETString(169092), MsgBoxStyle.OkOnly, GetETString(148))
                    Return Nothing
                End If
                cellName = FieldGrid.Rows(rowIndex).Cells(0).Value.ToString()
                If Len(Trim(cellName)) > 0 Then
                    fieldType = FieldGrid.Rows(rowIndex).Cells(1).Value.ToString()
                    ' An empty or missing length or scale falls back to the GetETString(74199)
                    ' text before CInt is applied.
                    If Not FieldGrid.Rows(rowIndex).Cells(2).Value Is Nothing Then
                        If Len(FieldGrid.Rows(rowIndex).Cells(2).Value) = 0 Then
                            fieldLength = GetETString(74199)
                        Else
                            fieldLength = FieldGrid.Rows(rowIndex).Cells(2).Value.ToString()
                        End If
                    Else
                        fieldLength = GetETString(74199)
                    End If
                    If Not FieldGrid.Rows(rowIndex).Cells(3).Value Is Nothing Then
                        If Len(FieldGrid.Rows(rowIndex).Cells(3).Value) = 0 Then
                            fieldScale = GetETString(74199)
                        Else
                            fieldScale = FieldGrid.Rows(rowIndex).Cells(3).Value.ToString()
                        End If
                    Else
                        fieldScale = GetETString(74199)
                    End If
                    Select Case fieldType
                        Case GetETString(68420), GetETString(68446), GetETString(68455)
                            ' A length of zero or less becomes the GetETString(213523) default.
                            If CInt(fieldLength) <= 0 Then
                                fieldLength = GetETString(213523)
                            End If
                        Case GetETString(68433)
                            If CInt(fieldLength) <= 0 Then
                                fieldLength = GetETString(213523)
                            End If
                            ' The scale must be below the length. For example, length 8 with scale
                            ' 9 fails 9 > 7, and the scale is reset to the GetETString(74199)
                            ' text.
                            If CInt(fieldScale) > CInt(fieldLength) - 1 Then
                                fieldScale = GetETString(74199)
                            End If
                        ' An unrecognised type is reported, but the row is still added with its
                        ' text unchanged.
                        Case Else
                            msgText = GetETString(70390) + cellName + GetETString(213528)
                            sMessage = GetETString(62936) + msgText
                            sCaption = GetETString(49298)
                            bFlg = False
                            DialogHelper.gf_PopMessagebox(sMessage, sCaption, bFlg)
                    End Select
                    fieldInfo = fieldType & GetETString(66455) & fieldLength & GetETString(66455) & fieldScale
                    ' For duplicate names the first row wins. Later rows are reported and left
                    ' out.
                    If Not FieldDictionary.ContainsKey(cellName) Then
                        FieldDictionary.Add(cellName, fieldInfo)
                    Else
                        msgText = GetETString(70390) + cellName + GetETString(213581)
                        sMessage = GetETString(62936) + msgText
                        sCaption = GetETString(49298)
                        bFlg = False
                        DialogHelper.gf_PopMessagebox(sMessage, sCaption, bFlg)
                    End If
                Else
                    MsgBox(GetETString(169092), MsgBoxStyle.OkOnly, GetETString(148))
                    Return Nothing
                End If
            Next
            Return FieldDictionary
        Catch
            Return Nothing
        End Try
    End Function

End Class
End Namespace
