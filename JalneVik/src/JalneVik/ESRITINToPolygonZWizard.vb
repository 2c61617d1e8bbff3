' A Windows Forms wizard lets the user pick a TIN layer from the current map, choose an output
' dataset name, and type an azimuth and an altitude. It then passes the TIN's folder path, spatial
' reference, output name and both angles to AppPaths.GMTinToPolygonZ, and adds the returned
' feature class to the focus map. The constructor fills the layer list and closes the form if the
' list is empty. ControlOutput gates the Next button and RefreshFinish gates Finish. The shared
' TinP field carries the chosen output name from the output button to the Finish handler.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports System.ComponentModel
Imports App
Namespace JalneVik
Public Class ESRITINToPolygonZWizard

    ''' <summary>
    ''' Filled by NewFullNameDataset in cmdResultShape_Click. The Finish handler reads its fullName,
    ''' classReplace and location fields, so Finish relies on the output button having run first.
    ''' </summary>
    Dim TinP As App.AppContext.DatasetNameInfo
    Dim TinSource As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim i As Integer
        Dim pLLayers As Microsoft.VisualBasic.Collection
        ' The returned Collection holds the entries that are added to cmbLay. A Nothing result and
        ' an empty result are treated alike below.
        pLLayers = LayerLookup.ReadListLayersTIN(ResourceLoader.Message(126139))
        ' Both failure cases show the same message and close the form before the list and help
        ' texts are set.
        If pLLayers Is Nothing Then
            Dim ret As MsgBoxResult = MsgBox(ResourceLoader.Message(203921), MsgBoxStyle.OkOnly, ResourceLoader.Message(203980))
            Me.Close()
            Exit Sub
        ElseIf pLLayers.Count = 0 Then
            Dim ret As MsgBoxResult = MsgBox(ResourceLoader.Message(203921), MsgBoxStyle.OkOnly, ResourceLoader.Message(203980))
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To pLLayers.Count
            Dim pos As Integer = cmbLay.Items.Add(pLLayers.Item(i))
        Next

        ' Both pages show the same help text.
        WizardPage1.HelpText = ResourceLoader.Message(34747)
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub ESRITINToPolygonWizard_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Me.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32(), ResourceLoader.Message(312756))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32(), ResourceLoader.Message(312756))
    End Sub

    ''' <summary>
    ''' The form closes only on Yes, and any other answer leaves the wizard open.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim resp As MsgBoxResult
        resp = MsgBox(ResourceLoader.Message(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.Message(203440))
        If resp = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes whether Finish is enabled when the move is raised for WizardPage2.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If sender Is WizardPage2 Then
            RefreshFinish()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pTinLayer As ITinLayer
        Dim pTin As ITin
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pInputCS As ISpatialReference
        Dim pGeoDataset As IGeoDataset
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pApplication As IApplication

        ' These host lookups sit outside the Try, so an exception here is not caught by the Catch
        ' below.
        pApplication = App.AppContext.MxApplication
        pMxDoc = pApplication.Document
        pMap = pMxDoc.FocusMap

        Try

            Dim formTitle As String = Me.Text
            Dim LayName As String = cmbLay.Text

            ' The layer is found again by its display text, so renaming the layer after the list
            ' was filled makes this return Nothing.
            pTinLayer = LayerLookup.GetTinLayerFromName(LayName)
            If pTinLayer Is Nothing Then
                Wizard1.labDescription.Text = ResourceLoader.Message(84436) & LayName & ResourceLoader.Message(203500)
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
            ' The same TIN object is used through three interfaces: ITin here, then IDataset for
            ' its path and IGeoDataset for its spatial reference.
            pTin = pTinLayer.Dataset
            pDataset = pTin
            ' The conversion gets the TIN's folder (its workspace and browse name, with the closing
            ' separator the engine joins its file names to) and spatial reference, not the layer object.
            Dim patName As String = IO.Path.Combine(pDataset.Workspace.PathName, pDataset.BrowseName) & IO.Path.DirectorySeparatorChar
            pGeoDataset = pTin
            '//Obtaining the spatial reference information from the TIN being converted.
            pInputCS = pGeoDataset.SpatialReference
            '// Get various bits of information from the form
            Dim resShapeName As String = TinP.fullName
            '//Check that the resulting dataset can be written (i.e. overwrite allowed and in read-write folder, or does not exist
            If TinP.classReplace Then
                ' Only reached when replacing is allowed; otherwise the name from the dialog is
                ' used without this check.
                If Not App.AppContext.WriteableFileClass(TinP.locationPath, TinP.baseName, TinP.locationCategory) Then
                    Wizard1.labDescription.Text = ResourceLoader.Message(203465) & TinP.fullName & ResourceLoader.Message(203500)
                    Wizard1.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim Azim As Double = Convert.ToDouble(AzimuthBox.Text)
            Dim Alti As Double = Convert.ToDouble(AltitudeBox.Text)

            Dim resultForm As New ResultLogoForm
            resultForm.Text = formTitle

            Dim a_ErrorString As String = String.Empty
            ' The True call comes before the conversion; each later path, including the Catch,
            ' ends with the call that passes False.
            DialogHelper.Call_Data_Tools(ResourceLoader.Message(155480), formTitle, True)
            ' A Nothing result means the conversion failed; a_ErrorString is then shown if it was
            ' filled, else a generic message.
            Dim LPoly As IFeatureClass = AppPaths.GMTinToPolygonZ(patName, pInputCS, resShapeName, Azim, Alti, a_ErrorString)
            If Not LPoly Is Nothing Then
                LayerLookup.DisplayInMXD(LPoly, pMap)
                resultForm.ResultLabel.Text = ResourceLoader.Message(137087)
                DialogHelper.Call_Data_Tools(ResourceLoader.Message(54127), formTitle, True)
                DialogHelper.Call_Data_Tools(ResourceLoader.Message(54036), "", False)
            Else
                If a_ErrorString = String.Empty Then
                    resultForm.ResultLabel.Text = ResourceLoader.Message(203690)
                Else
                    resultForm.ResultLabel.Text = a_ErrorString
                End If
                DialogHelper.Call_Data_Tools(ResourceLoader.Message(54021) & a_ErrorString, formTitle, True)
                DialogHelper.Call_Data_Tools(ResourceLoader.Message(54036), "", False)
            End If
            ' The result dialog opens modally over the wizard's top-left corner with the same
            ' owner; the wizard closes after the dialog is dismissed.
            resultForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            Dim ret As DialogResult = resultForm.ShowDialog()
            resultForm.Dispose()
            Close()
            Finalize()
        Catch ex As Exception
            ' Issues the same False call as the normal paths before showing the exception text.
            DialogHelper.Call_Data_Tools(ResourceLoader.Message(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' Runs on every exit path, including the early Exit Sub returns above.
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Picking a layer reveals the output controls but keeps any output name already chosen, then
    ''' rechecks Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ControlOutput()
    End Sub

    ''' <summary>
    ''' An output name can only be chosen after a layer is selected.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            Dim ret As MsgBoxResult = MsgBox(ResourceLoader.Message(205145), MsgBoxStyle.OkOnly, ResourceLoader.Message(148))
            Exit Sub
        End If
        ' TinP is filled by reference; on a False result the box is cleared, so ControlOutput
        ' disables Next.
        If App.AppContext.NewFullNameDataset(ResourceLoader.Message(203880), TinP, Me) Then
            txtResult.Text = TinP.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ControlOutput()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present.
    ''' </summary>
    Private Sub ControlOutput()
        Dim rmsg As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Setting Handled to True stops the key from reaching the box, so TextSelectedEvent decides
    ''' which characters are accepted.
    ''' </summary>
    Private Sub txtAZ_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AzimuthBox.KeyPress
        Dim KeyChar As Char = e.KeyChar
        Dim RT As TextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.TextSelectedEvent(RT, KeyChar, False)
    End Sub

    Private Sub txtAZ_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AzimuthBox.TextChanged
        RefreshFinish()
    End Sub

    ''' <summary>
    ''' Uses the same key filter as the azimuth box.
    ''' </summary>
    Private Sub txtAL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AltitudeBox.KeyPress
        Dim KeyChar As Char = e.KeyChar
        Dim RT As TextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.TextSelectedEvent(RT, KeyChar, False)
    End Sub

    Private Sub txtAL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltitudeBox.TextChanged
        RefreshFinish()
    End Sub

    ''' <summary>
    ''' Only emptiness is checked here; the number format is checked when Finish converts the text.
    ''' </summary>
    Private Sub RefreshFinish()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If AzimuthBox.Text = String.Empty Or AltitudeBox.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
