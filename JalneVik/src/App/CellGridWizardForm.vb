' Builds a three-page wizard form: during construction it loads the available coordinate systems
' into a combo box and sets each page's help text from resources. If no coordinate systems come
' back, it shows a message and makes the form close as soon as it loads.
Imports System.Windows.Forms
Imports System.Data
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor


Namespace App
Friend Class CellGridWizardForm
    Private datasetInfo As AppContext.DatasetNameInfo
    Private inputSpatialReference As ISpatialReference
    Private outputSpatialReference As ISpatialReference
    Private extent As IEnvelope


    Public Sub New()
        MyBase.New()

        setIcon(Me)

        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()
        Dim colSpatialRef As New Collection
        Dim result As MsgBoxResult, i As Integer
        colSpatialRef = LayerLookup.GetCoordSystemsForCombo(ResourceLoader.GetString(111004))


        ' A null collection and an empty one get the same message and closing behaviour, and
        ' neither fills the combo box.
        If colSpatialRef Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            ' The close is hooked to Load because no window exists yet while the constructor runs.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
        Else
            If colSpatialRef.Count = 0 Then
                result = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))

                AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
                Exit Sub
            End If
            ' The fixed resource entry takes index 0, so the 1-based collection lines up:
            ' colSpatialRef(3) lands at combo index 3.
            Dim c1 As Integer = LayoutComboBox.Items.Add(ResourceLoader.GetString(302672))
            For i = 1 To colSpatialRef.Count
                Dim c As Integer = LayoutComboBox.Items.Add(colSpatialRef(i))
            Next

            Me.FirstPage.HelpText = ResourceLoader.GetString(310137)
            Me.SecondPage.HelpText = ResourceLoader.GetString(310567)
            Me.ThirdPage.HelpText = ResourceLoader.GetString(310905)
        End If

    End Sub


    ''' <summary>Gives the form the extension's small icon.</summary>
    Private Shared Sub setIcon(ByVal form As Form)
        form.Icon = Icon.FromHandle(ImageResources.etgw_small.GetHicon())
    End Sub
End Class
End Namespace
