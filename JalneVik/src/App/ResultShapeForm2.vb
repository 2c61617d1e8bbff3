Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ETGWCommonApp

Namespace App
Friend Class ResultShapeForm2
    Dim pSRef As AppContext.DatasetNameInfo
    Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    Dim pFlexGridRows As Integer
    Dim pFlexGridFirstRow As Integer
    Dim pDirectory As String
    Dim pDummy As Boolean = True
    Dim pAuto As Boolean = False

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()

        Call InitializeComponent()

        ' The order of these four entries sets the SelectedIndex the shape type handler sees, so
        ' keep them in this order.
        ShapeTypeCombo.Items.Add(ResourceLoader.LocalizeDefaultLanguage(16459))
        ShapeTypeCombo.Items.Add(ResourceLoader.LocalizeDefaultLanguage(9338))
        ShapeTypeCombo.Items.Add(ResourceLoader.LocalizeDefaultLanguage(9171))
        ShapeTypeCombo.Items.Add(ResourceLoader.LocalizeDefaultLanguage(54208))

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap
        ' This local shadows the field of the same name. The field is set only when the map has a
        ' spatial reference; otherwise it stays Nothing and the label keeps its designer text.
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference = pMap.SpatialReference

        If Not pSpatialReference Is Nothing Then
            Me.pSpatialReference = pSpatialReference
            ReferenceLabel.Text = Me.pSpatialReference.Name
        End If

        With FieldGrid
            ' Widths are scaled by the display factor, e.g. at 1.5 the first column is 150 pixels.
            ' The grid must already have four columns.
            .Columns(0).Width = CType(100 * SharedDefinitions.DisplayScale, Integer)
            .Columns(1).Width = CType(50 * SharedDefinitions.DisplayScale, Integer)
            .Columns(2).Width = CType(55 * SharedDefinitions.DisplayScale, Integer)
            .Columns(3).Width = CType(45 * SharedDefinitions.DisplayScale, Integer)
            .RowTemplate.Height = CType(18 * SharedDefinitions.DisplayScale, Integer)
            .ColumnHeadersHeight = CType(20 * SharedDefinitions.DisplayScale, Integer)
            .RowCount = 50
        End With

        FirstWizardPage.HelpText = ResourceLoader.LocalizeDefaultLanguage(49339)
        SecondWizardPage.HelpText = FirstWizardPage.HelpText

        ' The spatial reference is kept in the field, so it is not released here.
        ' The document and map references are shared with the host and are left for it to manage.

        ' Handlers are attached only after the combo and grid are filled, so that setup runs no
        ' handler code.
        AddHandler Me.KeyDown, AddressOf ResultShapeForm2_KeyDown
        AddHandler Wizard.HelpClick, AddressOf Wizard_HelpClick
        AddHandler Wizard.FinishClick, AddressOf Wizard_FinishClick
        AddHandler Wizard.OnMoveNext, AddressOf Wizard_OnMoveNext
        AddHandler Wizard.CancelClick, AddressOf Wizard_CancelClick
        AddHandler ResultShapeButton.Click, AddressOf ResultShapeButton_Click
        AddHandler ShapeTypeCombo.SelectedIndexChanged, AddressOf ShapeTypeCombo_SelectedIndexChanged
        AddHandler FieldGrid.EditingControlShowing, AddressOf FieldGrid_EditingControlShowing
        AddHandler FieldGrid.CellClick, AddressOf FieldGrid_CellClick
        AddHandler OptionsListBox.Click, AddressOf OptionsListBox_Click
        AddHandler FieldsListBox.Click, AddressOf FieldsListBox_Click
        AddHandler ReferenceButton.Click, AddressOf ReferenceButton_Click
        AddHandler AttributeCheckBox.CheckedChanged, AddressOf AttributeCheckBox_CheckedChanged
    End Sub

    ''' <summary>F1 opens the help, as the Help button does.</summary>
    Private Sub ResultShapeForm2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then Wizard_HelpClick()
    End Sub

    Private Sub Wizard_HelpClick()
        HelpNative.ShowHelp(Me.Handle.ToInt32(), String.Empty)
    End Sub

    Private Sub Wizard_CancelClick()
        Me.Close()
    End Sub

    ''' <summary>The fields page is optional, so arriving there turns Finish on.</summary>
    Private Sub Wizard_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        If page Is SecondWizardPage Then page.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Creates the empty feature class, as the Create Feature Class tool does (type, spatial
    ''' reference or an unknown one, M, Z), adds the named rows of the grid as fields when asked,
    ''' and loads it into the map.
    ''' </summary>
    Private Sub Wizard_FinishClick()
        If pSRef.classReplace AndAlso Not AppContext.ReplaceTableExist(pSRef.locationPath, pSRef.baseName, pSRef.locationCategory) Then
            Wizard.labDescription.Text = ResourceLoader.GetString(203465) & pSRef.fullName & ResourceLoader.GetString(203500)
            Exit Sub
        End If
        Dim pSR As ISpatialReference = If(pSpatialReference, New UnknownCoordinateSystem)
        Dim pFC As IFeatureClass = FieldHelper.CreateFeatureClass(pSRef.fullName, "FID", ShapeTypeCombo.Text, pSR, "Shape", MCheckBox.Checked, ZCheckBox.Checked)
        If pFC Is Nothing Then
            MsgBox(ResourceLoader.GetString(203690), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        If AttributeCheckBox.Checked Then
            For Each row As DataGridViewRow In FieldGrid.Rows
                If Trim(CStr(row.Cells(0).Value)) <> String.Empty Then FieldHelper.AddField(pFC, Trim(CStr(row.Cells(0).Value)), row.Cells(1).Value, CInt(Val(row.Cells(2).Value)), CInt(Val(row.Cells(3).Value)))
            Next
        End If
        Dim pMxDoc As IMxDocument = CType(CType(AppContext.MxApplication, IApplication).Document, IMxDocument)
        LayerLookup.LoadFeatureClassToMap(pFC, pMxDoc.FocusMap)
        ' The document and map references are shared with the host and are left for it to manage.
        Me.Close()
    End Sub

    ''' <summary>Picks the output; a cancelled dialog clears the box, which turns Next off.</summary>
    Private Sub ResultShapeButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If AppContext.GF_DefineDataName(Me.Text, pSRef, Me) Then ResultTextBox.Text = pSRef.fullName Else ResultTextBox.Text = String.Empty
        SetNext()
    End Sub

    Private Sub ShapeTypeCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetNext()
    End Sub

    ''' <summary>Next needs a shape type and an output name.</summary>
    Private Sub SetNext()
        Wizard.CurrentPage.NextEnabled = ShapeTypeCombo.SelectedIndex >= 0 AndAlso ResultTextBox.Text <> String.Empty
    End Sub

    ''' <summary>
    ''' A click in the type column of a named row shows the field types over the cell;
    ''' OptionsListBox_Click writes the choice into it.
    ''' </summary>
    Private Sub FieldGrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        OptionsListBox.Visible = False
        FieldsListBox.Visible = False
        If e.RowIndex < 0 OrElse e.ColumnIndex <> 1 OrElse Trim(CStr(FieldGrid.Rows(e.RowIndex).Cells(0).Value)) = String.Empty Then Exit Sub
        Dim rect As System.Drawing.Rectangle = FieldGrid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
        OptionsListBox.DataSource = {ResourceLoader.GetString(68420), ResourceLoader.GetString(68455), ResourceLoader.GetString(68446), ResourceLoader.GetString(68433)}
        OptionsListBox.Location = OptionsListBox.Parent.PointToClient(FieldGrid.PointToScreen(rect.Location))
        OptionsListBox.Width = rect.Width
        OptionsListBox.Height = CInt(OptionsListBox.Items.Count * 15 * SharedDefinitions.DisplayScale)
        OptionsListBox.SelectedItem = CStr(FieldGrid.CurrentCell.Value)
        OptionsListBox.Visible = True
        OptionsListBox.BringToFront()
    End Sub

    Private Sub OptionsListBox_Click(ByVal sender As Object, ByVal e As EventArgs)
        FieldGrid.CurrentCell.Value = OptionsListBox.Text
        OptionsListBox.Visible = False
    End Sub

    Private Sub FieldsListBox_Click(ByVal sender As Object, ByVal e As EventArgs)
        FieldGrid.CurrentCell.Value = FieldsListBox.Text
        FieldsListBox.Visible = False
    End Sub

    Private Sub FieldGrid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        Dim tb As TextBox = TryCast(e.Control, TextBox)
        If tb Is Nothing Then Exit Sub
        RemoveHandler tb.KeyPress, AddressOf FieldCell_KeyPress
        AddHandler tb.KeyPress, AddressOf FieldCell_KeyPress
    End Sub

    ''' <summary>Names and types take field-name characters; length and scale take digits.</summary>
    Private Sub FieldCell_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        e.Handled = If(FieldGrid.CurrentCell.ColumnIndex < 2, NativeMethods.pf_CheckDataFieldKeyPress(tb, e.KeyChar), NativeMethods.pf_CheckDataINTKeyPress(tb, e.KeyChar))
    End Sub

    ''' <summary>Opens the spatial reference dialog from the current choice (or an unknown system).</summary>
    Private Sub ReferenceButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim pSR As ISpatialReference = If(pSpatialReference, New UnknownCoordinateSystem)
        Dim pNew As ISpatialReference = NativeMethods.CreateSpatialReference(pSR, pSR.HasXYPrecision, pSR.HasZPrecision, pSR.HasMPrecision, Me.Handle.ToInt32)
        If pNew Is Nothing Then Exit Sub
        pSpatialReference = pNew
        ReferenceLabel.Text = pNew.Name
    End Sub

    ''' <summary>The field grid is used only when attribute fields are asked for.</summary>
    Private Sub AttributeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldGrid.Enabled = AttributeCheckBox.Checked
    End Sub

End Class
End Namespace
