' Hosts two entry points that each open the wizard as a modal dialog. The run button opens it
' without any check. Clicking the panel first looks at the editor's state and shows a message
' instead while an edit session is active. The Doc and Application properties only store the
' references the caller passes in; nothing shown reads them back.
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports App

Namespace JalneVik
Public Class frmETGWCommand
    Private m_Application As IApplication
    Private m_Doc As IMxDocument

    Public WriteOnly Property Doc() As IMxDocument
        Set(ByVal value As IMxDocument)
            m_Doc = value
        End Set
    End Property

    Public WriteOnly Property Application() As IApplication
        Set(ByVal value As IApplication)
            m_Application = value
        End Set
    End Property

    Private Sub cmdWizard1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click
        Dim frmETGWMain As New WizardForm
        If Not frmETGWMain Is Nothing And Not frmETGWMain.Disposing Then
            frmETGWMain.ShowDialog()
            ' Dispose is called after ShowDialog returns because a form shown modally is hidden,
            ' not disposed, when it closes.
            frmETGWMain.Dispose()
        End If
    End Sub

    Private Sub panETGW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EtgwPanel.Click
        Try
            Dim curEditor As IEditor
            curEditor = NativeMethods.GetEditor()
            ' The wizard is blocked only during an active edit session; any other edit state falls
            ' through to opening it.
            If curEditor.EditState = esriEditState.esriStateEditing Then
                MsgBox(ResourceLoader.ane(365))
            Else
                Dim frmETGWMain As New WizardForm
                If Not frmETGWMain Is Nothing And Not frmETGWMain.Disposing Then
                    frmETGWMain.ShowDialog()
                    frmETGWMain.Dispose()
                End If
            End If
        Catch ex As Exception
            ' Any failure, from getting the editor or from the wizard, is reported by appending a
            ' resource message to Err.Description and is not rethrown.
            MsgBox(Err.Description & ResourceLoader.ane(444))
        End Try
    End Sub

End Class
End Namespace
