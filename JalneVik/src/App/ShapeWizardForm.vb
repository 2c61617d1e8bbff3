' Sets up the shape wizard form. The constructor fetches a layer list; if none comes back, it
' shows a message and closes the form once it loads. Otherwise it fills the layout combo box,
' scales the grid to the display, and gives the second wizard page the first page's help text.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework

Namespace App
Partial Friend Class ShapeWizardForm
    Inherits System.Windows.Forms.Form

    Private selectedDataset As AppContext.DatasetNameInfo

    Private isBusy As Boolean
    Private selectedObject As Object
    Private firstIndex As Integer
    Private secondIndex As Integer
    Private firstText, secondText As String

    Public Sub New()
        MyBase.New()

        isBusy = False
        System.Windows.Forms.Application.DoEvents()
        ' need to wait for the maps to be build

        InitializeComponent()

        Dim layerNames As New Collection
        layerNames = LayerLookup.GetLayerList(ResourceLoader.GetString(129704))

        If layerNames Is Nothing Then
            Dim reply = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            ' The close is put off to the Load handler because the form is not shown yet while the
            ' constructor runs, and Exit Sub skips filling the controls.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If

        ' An empty list gets the same message and delayed close as a missing one.
        If layerNames.Count = 0 Then
            Dim reply = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If

        Dim x As Integer
        ' Collection is 1-based, so indexes run from 1 to Count.
        For x = 1 To layerNames.Count
            Me.LayoutComboBox.Items.Add(layerNames.Item(x))
        Next

        ' Base pixel sizes are multiplied by DisplayScale; with a scale of 2, this column becomes
        ' 100 pixels and the next 200.
        Me.ShapeGrid.Columns(0).Width = 50 * SharedDefinitions.DisplayScale
        Me.ShapeGrid.Columns(1).Width = 100 * SharedDefinitions.DisplayScale
        Me.ShapeGrid.Columns(2).Width = 50 * SharedDefinitions.DisplayScale
        Me.ShapeGrid.Columns(3).Width = 50 * SharedDefinitions.DisplayScale

        Me.ShapeGrid.RowTemplate.Height = 18 * SharedDefinitions.DisplayScale
        Me.ShapeGrid.ColumnHeadersHeight = 20 * SharedDefinitions.DisplayScale

        Me.WizardPageOne.HelpText = ResourceLoader.GetString(225675)
        Me.WizardPageTwo.HelpText = WizardPageOne.HelpText


    End Sub
End Class
End Namespace
