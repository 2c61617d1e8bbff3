' Sets up a three-page wizard form for either an offset or a shift operation on a chosen map
' layer. The constructor fills the layer combo box from ShapeLoader's list of graphic layers of a
' resource-loaded layer type. It then relabels the controls from string resources according to the
' function name passed in. When no layers are found, it shows a message and closes the form once
' it loads.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports System.ComponentModel
Imports System.Text

Imports ETGWCommonApp
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessor

Namespace App
Partial Friend Class ResultWizardForm
    Inherits Form

    Private oWiz As AppContext.DatasetNameInfo
    Private sFun As String

    Public Sub New(ByVal sFun As String)
        Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        Me.sFun = sFun

        Dim graphicLayerNames As New Collection
        Dim sLayerType As String = ResourceLoader.GetString(129704)
        graphicLayerNames = ShapeLoader.list_graphic_layers(sLayerType)
        If graphicLayerNames Is Nothing Then
            Dim vReturn As MsgBoxResult = MsgBox("You don't have any map layer in active view.", MsgBoxStyle.OkOnly, "Missing requirement")
            ' The close is deferred to the Load event because the form has not been shown yet.
            ' Exit Sub skips filling and relabeling, so the form briefly keeps its designer
            ' labels.
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If
        ' A Nothing result and an empty collection are handled the same way.
        If graphicLayerNames.Count() = 0 Then
            Dim vReturn As MsgBoxResult = MsgBox("You don't have any map layer in active view.", MsgBoxStyle.OkOnly, "Missing requirement")
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 through Count.
        For i As Integer = 1 To graphicLayerNames.Count
            LayoutComboBox.Items.Add(graphicLayerNames.Item(i))
        Next


        ' The match is case-sensitive, and any other value keeps the designer labels. "Offset"
        ' hides the To label and the fourth parameter box, while "Shift" shows them.
        If sFun = "Offset" Then
            FromLabel.Text = ResourceLoader.GetString(213711)
            ToLabel.Visible = False
            Par4TextBox.Visible = False
            MethodLabel.Text = ResourceLoader.GetString(213862)
            ParamsLabel.Text = ResourceLoader.GetString(213919)
            Option2Button.Text = ResourceLoader.GetString(213984)
            Me.Text = ResourceLoader.GetString(214031)
            Me.MainWizard.HelpTitle = ResourceLoader.GetString(49706)
            Me.WizardPage1Property.HelpText = ResourceLoader.GetString(49733)

        ElseIf sFun = "Shift" Then
            FromLabel.Text = ResourceLoader.GetString(214072)
            Par4TextBox.Visible = True
            ToLabel.Visible = True
            MethodLabel.Text = ResourceLoader.GetString(214103)
            ParamsLabel.Text = ResourceLoader.GetString(214156)
            Option2Button.Text = ResourceLoader.GetString(214221)
            Me.Text = ResourceLoader.GetString(214268)
            Me.MainWizard.HelpTitle = ResourceLoader.GetString(49919)
            Me.WizardPage1Property.HelpText = ResourceLoader.GetString(49944)
        End If

        ' Pages 2 and 3 copy page 1's help text, whichever branch set it.
        Me.WizardPage2Property.HelpText = WizardPage1Property.HelpText
        Me.WizardPage3Property.HelpText = WizardPage1Property.HelpText
    End Sub
End Class
End Namespace
