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
        NativeMethods.releaseObject(pMxDoc)
        NativeMethods.releaseObject(pMap)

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

End Class
End Namespace
