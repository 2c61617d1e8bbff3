' Sets up a wizard form that offers the layers returned by LayerLookup.CollectionLayers in a combo
' box. When no layers come back, it shows a message and closes itself as soon as it loads.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports System.Math

Namespace App
Partial Friend Class ShapeWizardForm2
    Inherits System.Windows.Forms.Form


    Private m_DatasetInfo As AppContext.DatasetNameInfo
    Private m_SpatialRefLow As ESRI.ArcGIS.Geometry.ISpatialReference
    Private m_SpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference
    Private loEnvlope As ESRI.ArcGIS.Geometry.IEnvelope

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Application.DoEvents()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim cLayers As New Collection
        ' The empty Collection created above is replaced by the lookup result. That result is then
        ' checked for both Nothing and zero items.
        cLayers = LayerLookup.CollectionLayers(LZ1)
        If (cLayers Is Nothing) Then
            MsgBox(fps1, MsgBoxStyle.OkOnly, fps2)
            ' The close waits for the Load event because the constructor must finish first. Exit
            ' Sub leaves the combo box unfilled.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        If cLayers.Count = 0 Then
            Dim responce As MsgBoxResult = MsgBox(fps1, MsgBoxStyle.OkOnly, fps2)
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        Dim ee As Integer
        ' The fp6 entry sits at index 0, so each layer's combo index matches its 1-based
        ' Collection position.
        Me.LayComboBox.Items.Add(fp6)
        For ee = 1 To cLayers.Count
            Me.LayComboBox.Items.Add(cLayers.Item(ee))
        Next
        WizardPage1.HelpText = fpp2

    End Sub
End Class
End Namespace
