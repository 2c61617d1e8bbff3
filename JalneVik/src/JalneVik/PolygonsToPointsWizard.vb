' A wizard that builds a point feature class from the polygons of a chosen map layer. The
' constructor fills the layer combo from App.LayerLookup with polygon layers. Picking a layer and
' an output dataset (kept in pResult) gates Next through CheckFinished, and leaving SecondPage
' gates Finish through CheckNext. On Finish the option controls are read and either
' App.LineRasterizer.fromPolysCentersIn2 or App.FeatureClassBuilder2.fromPolysToPoints is called.
' The map then zooms to the result, a modal result dialog is shown and the wizard closes.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework

Namespace JalneVik
Public Class PolygonsToPointsWizard

    ''' <summary>
    ''' Output dataset description written by App.AppContext.SelectNewLayer in cmdResultShape_Click
    ''' and read on Finish for the full name, location path, base name, category and replace flag.
    ''' </summary>
    Dim pResult As App.AppContext.DatasetNameInfo

    Public Sub New()

        MyBase.New()

        Application.DoEvents()
        InitializeComponent()

        'Cargar listas
        Dim myLayers As New Collection
        ' The returned Collection is 1-based, so the loop below runs 1 To Count. The combo text is
        ' later passed to getLayerByName, so the added items must match layer names.
        myLayers = App.LayerLookup.getLayers("Polygon")
        ' A Nothing result and an empty collection are handled alike: the same message is shown,
        ' Close is called and construction stops, leaving the combo empty.
        If myLayers Is Nothing Then
            MsgBox("The map has no layers loaded.", MsgBoxStyle.OkOnly, "No layers loaded")
            Me.Close()
            Exit Sub
        End If
        If myLayers.Count = 0 Then
            Dim PosMsg As MsgBoxResult = MsgBox("The map has no layers loaded.", MsgBoxStyle.OkOnly, "No layers loaded")
            Me.Close()
            Exit Sub
        End If
        For i As Integer = 1 To myLayers.Count
            Me.cmbLay.Items.Add((myLayers(i)))
        Next

        Me.FirstPage.HelpText = "Creates points from the polygons of the input layer."
        Me.SecondPage.HelpText = FirstPage.HelpText


    End Sub

    ''' <summary>
    ''' F1 opens the same "PolygonsToPoints" help topic as the wizard's Help button, using this
    ''' window's handle as the parent.
    ''' </summary>
    Private Sub ToolForm_KeyDown(ByVal ss As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            App.HelpNative.ShowHelpToolForm(Me.Handle.ToInt32, "PolygonsToPoints")
        End If
    End Sub

#Region "UI"

    Private Sub wizDLLFillGaps_HelpClick() Handles WizardControl.HelpClick
        App.HelpNative.ShowHelpToolForm(Me.Handle.ToInt32, "PolygonsToPoints")
    End Sub

    Private Sub wizDLLFillGaps_CancelClick() Handles WizardControl.CancelClick

        Dim PosMsg As MsgBoxResult = MsgBox("Do you want to cancel the wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel Wizard")
        If PosMsg = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        End If


    End Sub




    Private Sub wizDLLFillGaps_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext

        ' Finish is re-evaluated only when moving on from SecondPage. CheckNext acts on whichever
        ' page is current when the event fires.
        If CurrentPage Is SecondPage Then
            CheckNext()
        End If


    End Sub

    Private Sub wizDLLFillGaps_FinishClick() Handles WizardControl.FinishClick


        Dim myApp As IApplication = App.AppContext.MxApplication
        Dim myMxDc As IMxDocument = myApp.Document
        Dim myMap As IMap = myMxDc.FocusMap
        Try

            Dim sFrmTit As String = Me.Text
            Dim inputLayerName As String = cmbLay.Text

            Dim myResName As String = pResult.fullName
            ' If the chosen output replaces an existing class, CheckOutpu must succeed first.
            ' Otherwise the description turns red, the output box is cleared and the wizard stays
            ' open so another output can be picked.
            If pResult.classReplace Then
                If Not App.AppContext.CheckOutpu(pResult.locationPath, pResult.baseName, pResult.locationCategory) Then
                    WizardControl.labDescription.Text = "Cannot write the result '" & pResult.fullName & "'!"
                    WizardControl.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            Dim pointOption As String
            If VerticesRadio.Checked Then pointOption = "Centers"
            If LabelsRadio.Checked Then pointOption = "Labels"
            If CentersRadio.Checked Then pointOption = "Vertices"
            If CentersInRadio.Checked Then pointOption = "All"
            ' pointOption starts as Nothing, and in Visual Basic Nothing = "" is True, so Deepest Point
            ' is chosen only when none of the four radios above is checked. The strings come from
            ' this mapping, not from the control names.
            If pointOption = "" Then pointOption = "Deepest Point"
            ' These flags are passed by position: DuplicatesCheck as multipart, PositionCheck as
            ' addunfill and ZmCheck as keepZM. They are read even when their controls are hidden.
            Dim multipart As Boolean = DuplicatesCheck.Checked
            Dim addunfill As Boolean = PositionCheck.Checked
            Dim errorMessage As String = String.Empty
            Dim keepZM As Boolean = ZmCheck.Checked
            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = sFrmTit
            App.DialogHelper.etFWA("Started at: ", sFrmTit, True)
            Dim myVertices As IFeatureClass = Nothing

            Dim myChkLayer As IFeatureLayer = App.LayerLookup.getLayerByName(inputLayerName)
            Dim myFCL As IFeatureClass = myChkLayer.FeatureClass
            ' Deepest Point goes to the rasterizer with a fixed 20000 argument. Every other option
            ' string goes to fromPolysToPoints together with the three flags.
            If pointOption = "Deepest Point" Then
                myVertices = App.LineRasterizer.fromPolysCentersIn2(myFCL, myResName, sFrmTit, "Works 1 of ", 20000)
            Else
                myVertices = App.FeatureClassBuilder2.fromPolysToPoints(myFCL, myResName, pointOption, multipart, "vertices", sFrmTit, "Works 1 of ", addunfill, keepZM)
            End If
            ' A Nothing result counts as failure. errorMessage is not assigned in this method, so
            ' the generic failure text is what is shown.
            If Not myVertices Is Nothing Then

                App.LayerLookup.zoomToLayer(myVertices, myMap)
                resultForm.ResultLabel.Text = "Operation successful."
                App.DialogHelper.etFWA("Finished at: ", sFrmTit, True)
                App.DialogHelper.etFWA("Elapsed: ", "", False)
            Else
                If errorMessage = String.Empty Then
                    resultForm.ResultLabel.Text = "The operation was unsuccessful."
                Else
                    resultForm.ResultLabel.Text = errorMessage
                End If
                App.DialogHelper.etFWA("Operation unsuccessful at: ", sFrmTit, True)
                App.DialogHelper.etFWA("Finished at: ", "", False)
                App.DialogHelper.etFWA("Elapsed: ", "", False)
            End If
            ' The result dialog opens at the wizard's position with the same owner. It is modal
            ' and is disposed before the wizard closes.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Owner
            Dim msg As DialogResult = resultForm.ShowDialog
            resultForm.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            App.DialogHelper.etFWA("Elapsed: ", "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' Choosing a layer reveals the output controls. The Z/M option is offered only when hasPOS or
    ''' hasMeasure reports true for the layer's feature class.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        Dim myLayer As IFeatureLayer = App.LayerLookup.getLayerByName(Me.cmbLay.Text)
        Dim myFCL As IFeatureClass = myLayer.FeatureClass
        If App.NativeMethods.hasPOS(myFCL) Or App.NativeMethods.hasMeasure(myFCL) Then
            Me.ZmCheck.Visible = True
        Else
            Me.ZmCheck.Visible = False
        End If

        Dim myDS As IGeoDataset = myFCL
        Dim mySR As ISpatialReference2 = myDS.SpatialReference

        CheckFinished()


    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen once an input layer is selected.
        If cmbLay.SelectedIndex < 0 Then MsgBox("You must provide an input layer.", MsgBoxStyle.OkOnly, "Operation canceled") : Exit Sub

        Dim dialogTitle As String = String.Empty

        ' When the selection is not confirmed the text box is cleared, so the CheckFinished call
        ' below disables Next.
        If App.AppContext.SelectNewLayer(dialogTitle, pResult, Me) Then
            Me.txtResult.Text = pResult.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        CheckFinished()


    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output text box is non-empty. The
    ''' setting applies to the page current at the time of the call.
    ''' </summary>
    Private Sub CheckFinished()
        Dim msg As String = String.Empty

        If cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        WizardControl.CurrentPage.NextEnabled = True


    End Sub

    ''' <summary>
    ''' Finish depends only on a layer being selected. The output name was already required before
    ''' Next could be used.
    ''' </summary>
    Private Sub CheckNext()
        If cmbLay.SelectedIndex < 0 Then WizardControl.CurrentPage.FinishEnabled = False : Exit Sub

        WizardControl.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' PositionCheck is shown only while VerticesRadio is checked. Its checked state is kept when
    ''' hidden and is still read on Finish.
    ''' </summary>
    Private Sub VerticesRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticesRadio.CheckedChanged
        If VerticesRadio.Checked = True Then
            Me.PositionCheck.Visible = True
        Else
            Me.PositionCheck.Visible = False
        End If

    End Sub
End Class
End Namespace
