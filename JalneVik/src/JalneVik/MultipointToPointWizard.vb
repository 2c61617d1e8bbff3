' Lets the user pick a feature layer from the focus map, choose an output dataset and write a
' point feature class built from that layer, which is then added to the map. The constructor fills
' the layer list, and choosing a layer or an output both end in setFinishButtonStatus, so Finish
' is enabled only once both are set. The output choice lives in saveShapeFile, which the browse
' handler fills and the Finish handler reads. Finish may first delete an existing destination
' class, then runs the conversion, adds the result to the map, shows a result dialog and closes
' the wizard.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports App
Namespace JalneVik
Public Class MultipointToPointWizard
    ''' <summary>
    ''' Filled by browseForFile in cmdResultShape_Click; the Finish handler reads its full name,
    ''' replace flag, location and base name from here.
    ''' </summary>
    Private saveShapeFile As AppContext.DatasetNameInfo

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim layerList As New Collection
        Dim layerFilter As String = ""
        ' A Nothing result and an empty collection are both handled the same way: a message box,
        ' then the form closes before any layer is listed.
        layerList = returnLayerCollection(layerFilter)
        If layerList Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        If layerList.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        ' The VB Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To layerList.Count
            cmbLay.Items.Add(layerList(i))
        Next
        MainPage.HelpText = ""
    End Sub

    Private Sub KeyDownHandler(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ShowHelp(Me.Handle.ToInt32, "")
        End Select
    End Sub
    Private Sub OnHelpClickHandler() Handles WizardControl.HelpClick
        ShowHelp(Me.Handle.ToInt32, "")
    End Sub
    Private Sub OnCancelClickHandler() Handles WizardControl.CancelClick
        ' Any answer other than Yes leaves the wizard open.
        Dim msg As MsgBoxResult = MsgBox(cmsg0011, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, cwizzard)
        If msg <> MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub
    Private Sub OnMoveNextHandler(ByVal page As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
    End Sub
    Private Sub Wizard1OnFinishClickHandler() Handles WizardControl.FinishClick
        Dim pApp As IApplication = MxApplication
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Try
            Dim txtSecondCaption As String = Me.Text
            Dim layerName As String = cmbLay.Text
            Dim newShape As String = saveShapeFile.fullName
            ' When replacement was chosen, the old class must be deleted before the conversion
            ' writes a class of the same name.
            If saveShapeFile.classReplace = True Then ' overwrite destination classes
                If deleteClassFromGeodatabase(saveShapeFile.locationPath, saveShapeFile.baseName, saveShapeFile.locationCategory) = False Then
                    ' If deletion fails, clearing txtResult and re-running setFinishButtonStatus
                    ' disables Finish, so the user must choose an output again.
                    WizardControl.labDescription.Text = cmsg0095 + saveShapeFile.fullName + cmsg0107
                    WizardControl.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    setFinishButtonStatus()
                    Exit Sub
                End If
            End If
            Dim keepZM As Boolean = ZmCheckBox.Checked
            Dim imsg As String = String.Empty

            Dim resultForm As New ResultLogoForm
            resultForm.Text = txtSecondCaption
            Call DialogHelper.ShowStatus(cmsg0106, txtSecondCaption, True)


            Dim outputFeatureClass As IFeatureClass = Nothing
            Dim inputFeatureClass As IFeatureClass

            Try
                Dim fncLayer As IFeatureLayer = returnFeatureLayer(layerName)
                inputFeatureClass = fncLayer.FeatureClass
                ' The chosen layer's feature class, the output name and the keepZM flag are passed
                ' to the builder; a Nothing result counts as failure.
                outputFeatureClass = FeatureClassBuilder2.MultipointToPointsExec(inputFeatureClass, newShape, cz2, keepZM)

                ' On success, Exit Try skips the failure labels below but still runs the Finally
                ' block.
                If outputFeatureClass Is Nothing = False Then
                    addLayerToArcMap(outputFeatureClass, pMap)
                    resultForm.ResultLabel.Text = cmsg0088
                    Call DialogHelper.ShowStatus(cmsg0051, txtSecondCaption, True)
                    Call DialogHelper.ShowStatus("", "", False)
                    Exit Try
                End If


                If imsg = String.Empty Then
                    resultForm.ResultLabel.Text = cmsg0119
                Else
                    resultForm.ResultLabel.Text = imsg
                End If

                Call DialogHelper.ShowStatus(cmsg0037, txtSecondCaption, True)
                Call DialogHelper.ShowStatus("", "", False)


            Catch ex As Exception
                ' Errors from the layer lookup or the conversion show the failure label and the
                ' message, then the result dialog is still shown.
                resultForm.ResultLabel.Text = cmsg0119
                Call DialogHelper.ShowStatus("", "", False)
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
            Finally

                ' Runs on success, failure and exception alike; outputFeatureClass starts as
                ' Nothing for the case where the conversion never returned.
                releaseCOMobject(outputFeatureClass)

            End Try

            ' The result dialog opens modally at the wizard's position with the same owner; the
            ' wizard closes only after the user dismisses it.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            Dim getMsgBoxResult As DialogResult = resultForm.ShowDialog
            resultForm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Catches errors raised outside the inner Try, such as from the deletion call or the
            ' status dialog.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally

            ' The document and map references are shared with the host and are left for it to manage.

        End Try


    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        StatusLabelOne.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        With cmbLay
            Dim inputLayerStr As String = .Text
            ' The layer is looked up again by its displayed name to reach its feature class.
            Dim inputLayer As IFeatureLayer = returnFeatureLayer(inputLayerStr)
            .Text = inputLayerStr

            Dim inputFeatureClass As IFeatureClass = inputLayer.FeatureClass
            ' The Z/M option is shown whenever the input class has M values, with or without Z.
            If (NativeMethods.HasZ(inputFeatureClass) And NativeMethods.HasM(inputFeatureClass)) = True Or NativeMethods.HasM(inputFeatureClass) = True Then
                ZmCheckBox.Visible = True
            Else
                ZmCheckBox.Visible = False
            End If

            Dim inputGeodataset As IGeoDataset = inputFeatureClass
            Dim spatialReferenceFromFeatureClass As ISpatialReference2 = inputGeodataset.SpatialReference
        End With

        setFinishButtonStatus()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(cmsg0114, MsgBoxStyle.OkOnly, cmsg0014)
            Exit Sub
        End If
        Dim strToolTip As String = cmsg0033
        ' A cancelled or failed browse clears the path text, which keeps Finish disabled.
        If browseForFile(strToolTip, saveShapeFile, Me) Then
            txtResult.Text = saveShapeFile.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Me.setFinishButtonStatus()
    End Sub
    Private Sub setFinishButtonStatus()
        ' Finish needs both a selected layer and a non-empty output path.
        If cmbLay.SelectedIndex < 0 Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
        Else
            Me.WizardControl.CurrentPage.FinishEnabled = True
        End If
    End Sub
End Class
End Namespace
