' Lets the user pick a listed polyline feature class, a direction and an output location, then
' builds an output feature class from it and loads that into the focus map. The constructor fills
' the layer combo, choosing a layer reveals the output controls, and the save dialog fills toAdd,
' which Finish later reads. ChangeResult enables Finish only when a layer is selected and an
' output name is shown. Finish shows progress through DialogHelper, calls
' FeatureClassBuilder.OpenFeatureClass, reports the outcome in a ResultLogoForm and then closes
' the wizard.
Imports System.Drawing
Imports System.Data
Imports System.Text
Imports System.Windows.Forms
Imports System.Math
Imports System.Management

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataManagementTools
Imports App
Namespace JalneVik
Public Class FlipPolylineZWizard
    ''' <summary>
    ''' Filled by GetSaveFileNameBase in cmdResultShape_Click; Finish reads its full name, replace
    ''' flag and location, and txtResult shows its full name.
    ''' </summary>
    Dim toAdd As App.AppContext.DatasetNameInfo

    Private Sub FlipPolylineZWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the same help topic as the wizard's Help button.
        If e.KeyCode = Keys.F1 Then
            Dim hHelp As Integer
            Dim helpTopic As String
            hHelp = Me.Handle.ToInt32
            helpTopic = ResourceLoader.GetString(293979)
            HelpNative.ShowHelp(hHelp, helpTopic)
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim fds As New Collection
        ' A Nothing or empty list shows a message and closes the form, ending construction before
        ' the combo or titles are set.
        fds = LayerLookup.listFeatureClasses(ResourceLoader.GetString(9338))
        If fds Is Nothing Then : MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980)) : Me.Close() : Exit Sub : End If
        If fds.Count = 0 Then : MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980)) : Me.Close() : Exit Sub : End If

        ' The Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To fds.Count
            cmbLay.Items.Add(fds(i))
        Next
        Me.Text = ResourceLoader.GetString(52782)

        Me.MainWizard.HelpTitle = ResourceLoader.GetString(52782)
        Me.DetailPage.HelpText = ResourceLoader.GetString(294014)

    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim hHelp As Integer = Me.Handle.ToInt32
        Dim helpTopic As String = ResourceLoader.GetString(293979)
        HelpNative.ShowHelp(hHelp, helpTopic)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the wizard; No leaves every entry in place.
        If MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetString(203440)) = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal SourcePage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication
        pApp = CType(App.AppContext.MxApplication, IApplication)
        Dim pmxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pmxDoc.FocusMap
        Try
            Dim bUp As Boolean
            Dim pFclass As IFeatureClass
            Dim pFLayer As IFeatureLayer
            Dim flippedFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim strFName As String, strLayer As String, strFname1 As String
            ' The wizard title doubles as the caption for the progress and result forms.
            strFName = Me.Text
            strLayer = cmbLay.Text
            strFname1 = toAdd.fullName
            ' When the output replaces an existing class, the target must still exist; otherwise
            ' the description turns red, the output text is cleared and ChangeResult disables
            ' Finish, so the user has to choose an output again.
            If toAdd.classReplace Then
                If Not App.AppContext.FileExists(toAdd.locationPath, toAdd.baseName, toAdd.locationCategory) Then
                    Me.MainWizard.labDescription.Text = ResourceLoader.GetString(203465) + toAdd.fullName + ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = "" : ChangeResult() : Exit Sub
                End If
            End If
            ' bUp is True exactly when DownRadio is checked, and it is passed unchanged to
            ' OpenFeatureClass.
            If Me.DownRadio.Checked Then bUp = True Else bUp = False

            Dim resultString As String = String.Empty
            Dim resultForm As New ResultLogoForm
            resultForm.Text = strFName

            DialogHelper.ShowCreateLoadLayer(ResourceLoader.GetString(155480), strFName, True)

            flippedFC = Nothing
            ' The layer is looked up by the combo's text; any failure here or in the build goes to
            ' the Catch below.
            pFLayer = LayerLookup.GetLayerByName(strLayer)
            pFclass = pFLayer.FeatureClass
            flippedFC = FeatureClassBuilder.OpenFeatureClass(pFclass, strFname1, bUp)

            ' A Nothing result from OpenFeatureClass is reported as a failure, and nothing is
            ' loaded into the map.
            If Not flippedFC Is Nothing Then
                LayerLookup.LoadResultIntoArcMap(flippedFC, pMap)
                resultForm.ResultLabel.Text = ResourceLoader.GetString(137087)
                DialogHelper.ShowCreateLoadLayer(ResourceLoader.GetString(54127), strFName, True)
                DialogHelper.ShowCreateLoadLayer(ResourceLoader.GetString(54036), "", False)
            Else
                If resultString = String.Empty Then
                    resultForm.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = resultString
                End If
                DialogHelper.ShowCreateLoadLayer(ResourceLoader.GetString(54021), strFName, True)
                DialogHelper.ShowCreateLoadLayer(ResourceLoader.GetString(54036), "", False)
            End If
            ' The result form opens at the wizard's top-left corner and takes the wizard's owner,
            ' so it stays with the host window.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Owner
            Dim DResult As DialogResult = resultForm.ShowDialog
            resultForm.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On an exception the progress display gets the same closing False call, the message
            ' is shown, and the wizard stays open for another try.
            DialogHelper.ShowCreateLoadLayer(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Selecting a layer reveals the output and direction controls, and ChangeResult re-checks
        ' whether Finish can be enabled.
        labS1.Visible = True : txtResult.Visible = True : cmdResultShape.Visible = True : DirectionGroup.Visible = True : ChangeResult()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output cannot be chosen before a layer is selected.
        If cmbLay.SelectedIndex < 0 Then MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148)) : Exit Sub
        ' Cancelling the save dialog clears txtResult, which disables Finish.
        If App.AppContext.GetSaveFileNameBase(ResourceLoader.GetString(203880), toAdd, Me) Then txtResult.Text = toAdd.fullName Else txtResult.Text = String.Empty
        ChangeResult()
    End Sub
    Private Sub ChangeResult()
        ' Finish is enabled only when a layer is selected and the output text is non-empty.
        If cmbLay.SelectedIndex < 0 Then Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        If txtResult.Text = String.Empty Then Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
