' Runs an event overlay between two map layers through a wizard. The user picks a source layer, a
' target layer, an output dataset and an operation, and the result goes through
' App.RouteBuilder.spatialDeformationEvents on the focused map. The constructor fills the source
' list and closes the form when fewer than two layers are offered. Picking a source rebuilds the
' target list, and the output button fills m_resultLayerStruct, which the Finish handler later
' reads. Two helper methods recompute Next and Finish after each change, and Finish shows a modal
' result dialog before the wizard closes.
Imports System
Imports System.ComponentModel
Imports Microsoft.VisualBasic

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataSourcesGDB

Imports JalneVik


Namespace JalneVik
Public Class OverlayEventsWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Filled by checkAccessFile in cmdResultShape_Click and read by Finish for fullName,
    ''' classReplace, locationPath, baseName and locationCategory, so Finish depends on the output
    ''' button having been used.
    ''' </summary>
    Private m_resultLayerStruct As App.AppContext.DatasetNameInfo
    Private fStruT As ESRI.ArcGIS.Geometry.ISpatialReference
    ''' <summary>
    ''' Caller's mode string, compared with translated strings; it must equal the translation of
    ''' STRformGeneric60 or STRformGeneric80 for the titles to be set.
    ''' </summary>
    Private fFunction As String

    Public Sub New(ByVal sFun As String)
        MyBase.New()

        Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        fFunction = sFun
        Dim collLay As New Collection
        ' The empty collection created above is replaced by this result, which may be Nothing.
        collLay = App.LayerLookup.GetLayersToTreeView("LayerFilter")

        ' With no layers the form closes itself inside the constructor and returns before any
        ' combo is filled.
        If collLay Is Nothing Then
            Dim resp As MsgBoxResult = MsgBox(JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBox34), , JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBox2))
            Me.Close()
            Exit Sub
        End If
        ' An overlay needs a distinct source and target, so a single layer ends the wizard the
        ' same way.
        If collLay.Count < 2 Then
            Dim resp As MsgBoxResult = MsgBox(JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBox40), , JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBox2))
            Me.Close()
            Exit Sub
        End If


        Dim i As Integer
        ' Visual Basic Collection indexes start at 1, hence 1 To Count.
        For i = 1 To collLay.Count
            Me.SourceCombo.Items.Add(collLay.Item(i))
        Next i
        ' A mode matching neither string keeps the designer's title and help. The options page
        ' still copies the selection page help below.
        If fFunction = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric60) Then
            Me.Text = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric94)
            Me.MainWizard.HelpTitle = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform37type)
            Me.SelectionPage.HelpText = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform37text)
        ElseIf fFunction = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric80) Then
            Me.Text = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform40text)
            Me.MainWizard.HelpTitle = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform40type)
            Me.SelectionPage.HelpText = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform40Const)
        End If
        Me.OptionsPage.HelpText = Me.SelectionPage.HelpText

    End Sub
    Private Sub OverlayEventsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ' F1 and the wizard's help button open the same topic.
                App.HelpNative.ShowHelp(Me.Handle.ToInt32, "html\deftasks.htm")
                Exit Select
        End Select

    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, "html\deftasks.htm")
    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim resp As MsgBoxResult
        resp = MsgBox(JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform18msgbox), MsgBoxStyle.Question + MsgBoxStyle.YesNo, JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform18msgbox2))
        ' Answering No leaves the wizard open with its state unchanged.
        If resp = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub MainWizard_MoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Only leaving the options page re-runs the target check.
        If CurrentPage Is Me.OptionsPage Then
            LayerHasSelectedFeatures1()
        End If
    End Sub
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp1 As ESRI.ArcGIS.Framework.IApplication = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc1 As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp1.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap1 As ESRI.ArcGIS.Carto.IMap = pMxDoc1.FocusMap

        Try
            Dim sourceLayerName As String = SourceCombo.Text
            Dim sTitlePrc As String = Me.Text
            Dim targetLayerName As String = TargetCombo.Text
            Dim outputName As String = m_resultLayerStruct.fullName

            ' When replacement is requested, the existing class must still be found. Otherwise a
            ' red message is shown, the output box is cleared and the wizard stays open.
            If m_resultLayerStruct.classReplace = True Then
                If App.AppContext.checkIfFeatureClassExists(m_resultLayerStruct.locationPath, m_resultLayerStruct.baseName, m_resultLayerStruct.locationCategory) = False Then
                    MainWizard.labDescription.Text = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBoxExit) & m_resultLayerStruct.fullName & JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBoxExit2)
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim bIntersect As Boolean
            ' Only the STRformGeneric60 mode runs without intersection. Any other mode string sets
            ' bIntersect to True.
            If fFunction = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric60) Then
                bIntersect = False
            Else
                bIntersect = True
            End If

            Dim sOP As String
            ' Radio buttons map to operation keywords, and Buffer is the fallback when neither of
            ' the first two is checked.
            If DefaultOption.Checked Then
                sOP = "Deformation"
            ElseIf SecondOption.Checked Then
                sOP = "Intersect"
            Else
                sOP = "Buffer"
            End If
            Dim sPath As String = String.Empty

            Dim progress As New App.ResultLogoForm
            progress.Text = sTitlePrc
            Dim foundFile As Boolean = False
            ' Called once before the run. The matching success or failure call, followed by a
            ' reset, comes after it.
            foundFile = App.DialogHelper.CheckFile("StatusStart", sTitlePrc, True)

            ' Layers are passed by their displayed names, along with the output full name and the
            ' focused map. True means the run succeeded.
            Dim retVal As Boolean = App.RouteBuilder.spatialDeformationEvents(sourceLayerName, targetLayerName, outputName, bIntersect, sOP, pMap1)


            If retVal = True Then
                progress.ResultLabel.Text = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform18progress)
                Dim doAdd As Boolean = App.DialogHelper.CheckFile("StatusSuccess", sTitlePrc, True)
                Dim doEnable As Boolean = App.DialogHelper.CheckFile("StatusReset", "", False)
            Else
                If sPath = String.Empty Then
                    progress.ResultLabel.Text = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform18progressLab2)
                Else
                    progress.ResultLabel.Text = sPath
                End If
                Dim doFail As Boolean = App.DialogHelper.CheckFile("StatusFailure", sTitlePrc, True)
                Dim doReset As Boolean = App.DialogHelper.CheckFile("StatusReset", "", False)
            End If

            ' The result dialog is placed over the wizard and shares its owner.
            progress.StartPosition = FormStartPosition.Manual
            progress.Left = Me.Left
            progress.Top = Me.Top
            progress.Owner = Me.Owner

            ' Modal, so the wizard closes only after the result dialog is dismissed.
            Dim formButtonPressed As System.Windows.Forms.DialogResult = progress.ShowDialog() ' Visualizzo la form con la progress bar
            progress.Dispose()

            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On any exception the reset call runs and the message is shown. The wizard is not
            ' closed.
            App.DialogHelper.CheckFile("StatusReset", "", False)
            MsgBox(ex.Message, , Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the target list so it never holds the current source. For example, with layers A, B
    ''' and C and source B, the targets are A and C. The output and target controls are also
    ''' revealed.
    ''' </summary>
    Private Sub SourceCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceCombo.SelectedIndexChanged

        Dim collLay As New Collection
        Me.TargetCombo.Items.Clear()
        Me.TargetCombo.Text = String.Empty
        collLay = App.LayerLookup.GetLayersToTreeView("LayerFilter")
        Dim i As Integer
        For i = 1 To collLay.Count
            ' Matching is by display text, so two layers with the same name would both be left
            ' out.
            If Not Me.SourceCombo.Text = CStr(collLay.Item(i)) Then
                Dim idx As Integer = Me.TargetCombo.Items.Add(collLay.Item(i))
            End If

        Next

        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.SecondLabel.Visible = True
        Me.ThirdLabel.Visible = True
        Me.TargetCombo.Visible = True
        ' Re-evaluates Next because the output may already have been chosen before the source
        ' changed.
        LayerHasSelectedFeatures()

    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output cannot be chosen until a source is selected.
        If SourceCombo.SelectedIndex < 0 Then
            Dim dd As MsgBoxResult = MsgBox(JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRmsgBox2Form), , JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRform18msgbox2))
            Exit Sub
        End If
        Dim msgErr As String = JalneVik.ModuleGeo.translate(JalneVik.ModuleGeo.STRformGeneric120)
        ' When the check returns True, the chosen output's full name is shown. Otherwise the box
        ' is cleared, which keeps Next off.
        If App.AppContext.checkAccessFile(msgErr, m_resultLayerStruct, Me) Then
            txtResult.Text = m_resultLayerStruct.fullName
        Else
            txtResult.Text = String.Empty
        End If

        LayerHasSelectedFeatures()


    End Sub
    ''' <summary>
    ''' Next requires both a selected source and a non-empty output box. For example, with a source
    ''' picked but no output yet, Next stays disabled.
    ''' </summary>
    Private Sub LayerHasSelectedFeatures()
        If SourceCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If

    End Sub
    ''' <summary>
    ''' On the options page, choosing a target turns Finish on; with no target, Next and Finish are turned off.
    ''' </summary>
    Private Sub LayerHasSelectedFeatures1()
        If TargetCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Me.OptionsPage.FinishEnabled = False
        Else
            ' A selection only turns Finish on and never turns Next back on here.
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If

    End Sub
    Private Sub TargetCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetCombo.SelectedIndexChanged
        ' Each target change re-runs the Finish check immediately.
        LayerHasSelectedFeatures1()
    End Sub

End Class
End Namespace
