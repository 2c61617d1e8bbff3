' Fills a wizard's layout combo box with the field names returned by LayerLookup.GetLayerFields,
' sizes the grid by SharedDefinitions.DisplayScale and gives both pages the same help text. If the
' lookup yields no fields, the form shows a message and closes itself on load.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ETGWCommonApp
Imports ESRI.ArcGIS.Geodatabase
Imports NorlaTro
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry

Namespace App
Partial Friend Class WizardForm2
    Inherits System.Windows.Forms.Form

    Private m_DatasetInfo As AppContext.DatasetNameInfo
    Private m_sOutputName As String
    Private bMainForm As Boolean
    Private m_iRow As Integer
    Private m_iCol As Integer

    Public Sub New()

        MyBase.New()

        bMainForm = False

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim slstFields As Collection = New Collection
        slstFields = LayerLookup.GetLayerFields(Trim(m_sOutputName))
        If slstFields Is Nothing Then
            MsgBox(My.Resources.str41_1, MsgBoxStyle.OkOnly, "ET GeoWizards")
            ' The form cannot close from inside its constructor, so a Load handler closes it once
            ' it is shown, and Exit Sub skips the rest of the setup.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        If slstFields.Count = 0 Then
            MsgBox(My.Resources.str41_1, MsgBoxStyle.OkOnly, "ET GeoWizards")
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        Dim indx As Integer

        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For indx = 1 To slstFields.Count
            LayoutComboBox.Items.Add(slstFields.Item(indx))
        Next

        ' Sizes are pixels at base scale; with DisplayScale 1.5 the columns become 120 and 255
        ' wide.
        FlexGrid.Columns(0).Width = CInt(80 * SharedDefinitions.DisplayScale)
        FlexGrid.Columns(1).Width = CInt(170 * SharedDefinitions.DisplayScale)
        FlexGrid.RowTemplate.Height = CInt(18 * SharedDefinitions.DisplayScale)
        FlexGrid.ColumnHeadersHeight = CInt(20 * SharedDefinitions.DisplayScale)
        PageOne.HelpText = "Select the Layer from arcmap to extract the data"
        PageTwo.HelpText = PageOne.HelpText
    End Sub

End Class
End Namespace
