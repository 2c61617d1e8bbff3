Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ArcMapUI

Namespace App
Partial Friend Class ResultOptionsForm
    Inherits System.Windows.Forms.Form

#Region "Regional Project"
    Private m_datasetInfo As AppContext.DatasetNameInfo

#End Region

#Region "Shared Form Handling"
    ''' <summary>
    ''' Shared across instances, its weak entries do not keep closed forms from being collected.
    ''' </summary>
    Private Shared s_colForms As _
       New List(Of WeakReference)
    Public Sub New()
        MyBase.New()

        ' Registration comes before the designer builds the controls, so even a form that closes
        ' at once is listed.
        ShowChildForm(Me)

        Windows.Forms.Application.DoEvents()
        ' InitializeComponent runs here, after the message pump, and must precede any use of
        ' LayoutCombo or the pages.
        LoadETResources()

        'Initialisation de la liste des couches
        Dim col As New Collection
        Dim layerKind As String = ResourceLoader.ane(129704)
        ' Nothing and an empty collection are treated alike: a message, then the form is set to
        ' close.
        col = LayerLookup.GetPolygonLayers(layerKind)
        If col Is Nothing Then
            MsgBox("No polygon layer is available in the map", MsgBoxStyle.OkOnly, "Operation stopped")
            ' The close waits for the Load event, so the form shuts as soon as it is shown.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        If col.Count = 0 Then
            MsgBox("No polygon layer is available in the map", MsgBoxStyle.OkOnly, "Operation stopped")
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        ' The VB Collection indexes from 1.
        For i = 1 To col.Count
            Me.LayoutCombo.Items.Add(col.Item(i))
        Next

        ' Both pages carry the same shapefile hint.
        Me.FirstPage.HelpText = "To select a shapefile"
        Me.SecondPage.HelpText = Me.FirstPage.HelpText

    End Sub


    ''' <summary>Keeps the new instance in the shared list of open forms.</summary>
    Private Shared Sub ShowChildForm(ByVal form As Form)
        s_colForms.Add(New WeakReference(form))
    End Sub

    ''' <summary>The designer's InitializeComponent under the name the constructor calls.</summary>
    Private Sub LoadETResources()
        InitializeComponent()
    End Sub

#End Region

End Class
End Namespace
