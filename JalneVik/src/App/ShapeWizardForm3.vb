' Sets up a two-page wizard form. The constructor builds the controls, fills a combo box from a
' looked-up collection, scales the grid sizes by the display factor and gives both pages one help
' text. If the collection is missing or empty, it shows a message and closes the form once it
' loads instead of closing mid-construction.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.AnalysisTools

Namespace App
Partial Friend Class ShapeWizardForm3

    Private m_DatasetName As AppContext.DatasetNameInfo
    Private m_firstshow As Boolean
    Private m_RowIndex As Integer
    Private m_ColumnIndex As Integer

    Sub New()
        MyBase.New()

        Call CheckInstance(Me)

        m_firstshow = False
        System.Windows.Forms.Application.DoEvents()
        ' Must run before any control is touched, since LayoutComboBox and FieldGrid are created
        ' here.
        Call Me.ShowNewLayers()

        Dim col As New Collection
        col = LayerLookup.GetCollection(ResourceLoader.SearchRecordString(129682))
        If col Is Nothing Then
            Dim rst = MsgBox(ResourceLoader.SearchRecordString(203921), MsgBoxStyle.OkOnly, ResourceLoader.SearchRecordString(203980))
            ' Exit Sub skips the rest of setup, so grid sizing and help text stay unset on a form
            ' that closes on load.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub

        ElseIf col.Count = 0 Then
            Dim rst = MsgBox(ResourceLoader.SearchRecordString(203921), MsgBoxStyle.OkOnly, ResourceLoader.SearchRecordString(203980))
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        ' Collection items are 1-based, so the loop runs from 1 to Count.
        For j As Integer = 1 To col.Count
            LayoutComboBox.Items.Add(col.Item(j))
        Next

        ' With a scale of 1.5, the first column becomes 120 pixels and the second 255 pixels.
        FieldGrid.Columns(0).Width = CInt(80 * SharedDefinitions.DisplayScale)
        FieldGrid.Columns(1).Width = CInt(170 * SharedDefinitions.DisplayScale)

        FieldGrid.RowTemplate.Height = CInt(18 * SharedDefinitions.DisplayScale)
        FieldGrid.ColumnHeadersHeight = CInt(20 * SharedDefinitions.DisplayScale)


        PageOne.HelpText = ResourceLoader.SearchRecordString(211248)
        PageTwo.HelpText = PageOne.HelpText

    End Sub


    ''' <summary>
    ''' Weak references let closed forms be collected while still listed.
    ''' </summary>
    Private Shared _Instances As New List(Of WeakReference)

    ''' <summary>Keeps the new instance in the shared list of open forms.</summary>
    Private Shared Sub CheckInstance(ByVal form As Form)
        _Instances.Add(New WeakReference(form))
    End Sub

    ''' <summary>The designer's InitializeComponent under the name the constructor calls.</summary>
    Private Sub ShowNewLayers()
        InitializeComponent()
    End Sub

End Class
End Namespace
