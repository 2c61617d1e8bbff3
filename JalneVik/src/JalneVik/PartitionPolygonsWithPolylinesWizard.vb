' A wizard form in which the user picks a polygon layer, a different line layer and an output
' dataset, then partitions the polygons by the lines and adds the result to the focused map. The
' constructor fills the source list. Choosing a source rebuilds the target list and reveals the
' output controls. The result button fills DatasetFullName, and CheckFinish is re-run after each
' change to gate the Finish button. Finish validates the inputs, checks feature-count limits,
' calls PolygonGeneralizer.PartitionPolygons and reports the outcome in a ResultLogoForm before
' closing the wizard.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

Namespace JalneVik
Public Class PartitionPolygonsWithPolylinesWizard

    ''' <summary>
    ''' Output dataset description, filled by AppContext.SetNewDataSetName in cmdResultShape_Click
    ''' and read at Finish for fullName, classReplace and the location fields.
    ''' </summary>
    Dim DatasetFullName As AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Lets pending window messages run after the designer setup and before the layer lookup.
        System.Windows.Forms.Application.DoEvents()

        'Add any initialization after the InitializeComponent() call
        Dim oFeatLays As Collection
        oFeatLays = LayerLookup.GetListOfLayers(GEO_FEATURE_LAYER)
        ' A missing collection and an empty one are both reported with ex03 and close the form;
        ' Exit Sub also skips the help text assignment.
        If oFeatLays Is Nothing Then
            Dim btn As MsgBoxResult = MsgBox(ex03, MsgBoxStyle.OkOnly, exCaption)
            Me.Close()
            Exit Sub
        Else
            If oFeatLays.Count = 0 Then
                MsgBox(ex03, MsgBoxStyle.OkOnly, exCaption)
                'give message no data
                Me.Close()
                Exit Sub
            End If

            Dim i As Integer
            ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
            For i = 1 To oFeatLays.Count
                SourceLayerBox.Items.Add(oFeatLays(i))
            Next
        End If

        MainPage.HelpText = rm.GetString("PNG_DLG_PARTITIONPOLYGONSPOLYLINES_HELP")

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button below.
    ''' </summary>
    Private Sub FormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                HelpNative.ShowHelp(Handle.ToInt32, "sdk_Partitioning_tools.htm")
        End Select
    End Sub

    Private Sub FormHelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Handle.ToInt32, "sdk_Partitioning_tools.htm")
    End Sub

    Private Sub FormCancelCLick() Handles MainWizard.CancelClick
        ' The wizard closes only on Yes; No leaves all choices intact.
        Dim btn As MsgBoxResult = MsgBox(cnsMsgCloseWizard, MsgBoxStyle.YesNo + MsgBoxStyle.Question, cnsMsgCloseWizardCaption)
        If btn = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Page moves need no handling because all inputs sit on one page.
    ''' </summary>
    Private Sub NextButtonClick(ByVal BackPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub

    Private Sub Form_Click() Handles MainWizard.FinishClick

        Dim pApp As IApplication
        pApp = AppContext.MxApplication

        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document

        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Try

            Dim Strname As String
            Strname = Me.Text  'text of the window
            'Work with the input/output checking

            Dim LayerNamePoly As String
            Dim LayerNameLine As String
            LayerNamePoly = SourceLayerBox.Text
            Dim ResultFile As String
            ResultFile = DatasetFullName.fullName

            ' When the chosen name replaces an existing class, that class must still exist at
            ' Finish time. If it does not, the red message is shown and txtResult is cleared, so
            ' CheckFinish turns Finish off until a new output is chosen.
            If DatasetFullName.classReplace = True Then
                If Not AppContext.ClassExists(DatasetFullName.locationPath, DatasetFullName.baseName, DatasetFullName.locationCategory) Then
                    Me.MainWizard.labDescription.Text = rm.GetString("PNG_CD_GENERAL_CLASS") & DatasetFullName.fullName & rm.GetString("PNG_CD_GENERAL_NOT_EXIST")
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    CheckFinish()
                    Exit Sub
                End If
            End If

            Dim brt As DialogResult
            Dim oFeatLayPoly As IFeatureClass
            Dim oFeatLayPolyline As IFeatureClass
            Dim tableError As String
            tableError = String.Empty

            ' One result form serves both the dataset-check failure path and the final success or
            ' abort report.
            Dim formError = New ResultLogoForm
            formError.Text = Strname
            LayerNameLine = TargetLayerBox.Text

            Dim outfc As IFeatureClass
            outfc = Nothing

            Dim selectLayer As IFeatureLayer
            ' Layers are resolved by the names shown in the two combo boxes, so the displayed text
            ' must match the layer name.
            selectLayer = LayerLookup.GetLayerByName(LayerNamePoly)
            oFeatLayPoly = selectLayer.FeatureClass

            selectLayer = LayerLookup.GetLayerByName(LayerNameLine)
            oFeatLayPolyline = selectLayer.FeatureClass

            ' When the check fails, the text left in tableError is shown to the user, and the
            ' wizard closes without partitioning.
            If KeyTable.CheckDataset(oFeatLayPoly, tableError, oFeatLayPolyline) = False Then
                formError.ResultLabel.Text = tableError
                formError.StartPosition = FormStartPosition.Manual
                ' Places the error form 20 pixels up and left of the wizard.
                formError.Left = (Me.Left - 20)
                formError.Top = (Me.Top - 20)
                formError.Owner = Me.Owner
                brt = formError.ShowDialog
                formError.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'checking number of features
            If Not KeyTable.IsAllowed(KeyTable.CompareLimit(100, oFeatLayPoly.FeatureCount(Nothing))) Or Not KeyTable.IsAllowed(KeyTable.CompareLimit(100, oFeatLayPolyline.FeatureCount(Nothing))) Then

                'Show message and than cancel
                Dim errmessage As String
                ' Each layer's feature count is passed through KeyTable.CompareLimit with 100 and
                ' then KeyTable.IsAllowed. Because the two tests are joined by Or, one disallowed
                ' layer is enough to stop. For example, an allowed polygon layer paired with a
                ' disallowed line layer still takes this branch.
                errmessage = rm.GetString("PNG_DLG_PARTITIONPOLYGONSPOLYLINES_MSG_TOO_LARGE")
                Dim showmessagebox As Boolean
                showmessagebox = True
                DialogHelper.ShowMessage(errmessage, Strname, showmessagebox)

                Dim limitShown As Boolean
                limitShown = NativeMethods.ShowLimitMessage(Strname)

                Dim btnox As String
                btnox = cnsMsgSuccsess
                DialogHelper.ShowMessage(btnox, Strname, showmessagebox)
                DialogHelper.ShowMessage(cnsMessageWindowTitle, "", False)

                'cancel 
                formError.Dispose()
                ' The wizard closes here without calling PartitionPolygons.
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'Main block
            outfc = PolygonGeneralizer.PartitionPolygons(oFeatLayPoly, oFeatLayPolyline, ResultFile)

            ' A non-Nothing class means the partition produced output, which is added to the
            ' focused map. Nothing is treated as an aborted calculation.
            If Not outfc Is Nothing Then
                LayerLookup.ShowFileOnMap(outfc, pMap)
                formError.ResultLabel.Text = cnsMsgOnMap
                DialogHelper.ShowMessage(cnsMsgSuccsess, Strname, True)
                DialogHelper.ShowMessage(cnsMessageWindowTitle, "", False)
            Else

                ' tableError is still empty here unless CheckDataset left text in it, so the
                ' generic abort message is the usual one.
                If tableError = String.Empty Then
                    formError.ResultLabel.Text = cnsMsgCalcAborted
                Else
                    formError.ResultLabel.Text = tableError
                End If
                DialogHelper.ShowMessage(cnsMessageCalcAborted, Strname, True)
                DialogHelper.ShowMessage(cnsMessageWindowTitle, "", False)
            End If

            ' The final result form is placed exactly over the wizard, unlike the error form
            ' above.
            formError.StartPosition = FormStartPosition.Manual
            formError.Left = Me.Left
            formError.Top = Me.Top
            formError.Owner = Me.Owner
            formError.ShowDialog()
            formError.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception is shown with the window title, and the wizard stays open so the user
            ' can retry.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SourceLayerBox.SelectedIndexChanged
        Dim oFeatLays As Collection
        ' The target list is rebuilt on every source change and its text is cleared, so an earlier
        ' target choice never survives a new source.
        TargetLayerBox.Items.Clear()
        TargetLayerBox.Text = String.Empty
        oFeatLays = LayerLookup.GetListOfLayers(GEO_FEATURE_LAYER)

        If Not oFeatLays Is Nothing Then
            Dim i As Integer
            For i = 1 To oFeatLays.Count
                ' Entries whose text equals the source name are left out, so a layer cannot be
                ' partitioned by itself. Any other layer with the same name is excluded as well.
                If SourceLayerBox.Text <> oFeatLays(i).ToString Then
                    TargetLayerBox.Items.Add(oFeatLays(i))
                End If
            Next
        End If
        ' The target and output controls are revealed once a source is chosen.
        TargetLabel.Visible = True
        TargetLayerBox.Visible = True
        ResultLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        CheckFinish()
    End Sub

    Private Sub TargetLayerBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TargetLayerBox.SelectedIndexChanged
        CheckFinish()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output name is only offered after a source layer is selected.
        If SourceLayerBox.SelectedIndex < 0 Then
            Dim btn As MsgBoxResult = MsgBox(cnsMsgNoLayerPart, MsgBoxStyle.OkOnly, "est")
            Exit Sub
        End If

        Dim DlgText As String
        DlgText = rm.GetString("PNG_CD_GENERAL_CREATE_NEW_SHAPEFILE_TITLE")

        ' A False return, such as a cancelled dialog, clears txtResult, which keeps Finish
        ' disabled.
        If AppContext.SetNewDataSetName(DlgText, DatasetFullName, Me) Then
            txtResult.Text = DatasetFullName.fullName
        Else
            txtResult.Text = String.Empty

        End If
        CheckFinish()
    End Sub

    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)

        Dim txt As TextBox = eventSender
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' Handled is set to ValidateText's result, so the key is dropped whenever that call
        ' returns True.
        eventArgs.Handled = NativeMethods.ValidateText(txt, KeyAscii, False)

    End Sub

    ''' <summary>
    ''' Finish is enabled only when both layers are selected and an output name is present. Each
    ''' test exits early, so the first missing input wins.
    ''' </summary>
    Private Sub CheckFinish()
        Dim ResultFile As String = String.Empty

        'enable/disable finish button
        If SourceLayerBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If TargetLayerBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
