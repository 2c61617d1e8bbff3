' A Windows Forms wizard in which the user picks a feature layer from the focus map and one of its
' fields, then runs DuplicateFinder.MarkDuplicates on that layer's feature class. The constructor
' fills the layer list from LayerLookup. Choosing a layer refills the field list. The Finish
' button is enabled only once both a layer and a field are chosen. Finish first passes the feature
' class through KeyTable checks, then shows progress messages through DialogHelper, runs the
' marking, reports the outcome in a ResultLogoForm and closes the wizard.
#Region " Imports "
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
#End Region

Namespace JalneVik
Public Class MarkDuplicatesWizard

    Private datasetInfo As AppContext.DatasetNameInfo

    ''' <summary>
    ''' Fills the layer combo from LayerLookup.GetLayerNames. If the lookup returns Nothing or an
    ''' empty collection, it shows the same message and closes, leaving the combo empty.
    ''' </summary>
    Public Sub New()

        Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim pLayCol As New Collection
        Dim sLayer As String = ResourceLoader.ane(129704)
        pLayCol = LayerLookup.GetLayerNames(sLayer)
        If pLayCol Is Nothing Then
            Dim res As MsgBoxResult = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        If pLayCol.Count = 0 Then
            Dim res As MsgBoxResult = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        ' A VB Collection is 1-based, so the loop runs from 1 to Count rather than from 0.
        For i As Integer = 1 To pLayCol.Count
            LayerCombo.Items.Add(pLayCol.Item(i))
        Next
        OptionsPage.HelpText = ResourceLoader.ane(223942)
    End Sub

    ''' <summary>
    ''' F1 and the wizard's Help button open the same help topic, passing the window handle as a
    ''' 32-bit integer.
    ''' </summary>
    Private Sub MarkDuplicatesWizard_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(223895))
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(223895))

    End Sub

    ''' <summary>
    ''' Cancel closes the wizard only after the user answers Yes; No leaves the wizard open with its
    ''' selections intact.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult = MsgBox(ResourceLoader.ane(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.ane(203440))
        If response = MsgBoxResult.Yes Then    ' User chose Yes.
            Me.Close()
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal pWPt As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub

#Region " OK processing "

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim app As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        app = AppContext.MxApplication
        pMxDoc = app.Document
        pMap = pMxDoc.FocusMap
        Dim Success As Boolean
        Dim Message, SetName, LayName, sMsg As String
        Dim messform As ResultLogoForm = Nothing
        Try
            SetName = Me.Text
            LayName = LayerCombo.Text
            sMsg = String.Empty

            messform = New ResultLogoForm
            messform.Text = SetName

            Dim pFC As IFeatureClass = Nothing
            Dim pFCC As Integer

            ' The layer is found again by the combo text, so that text must match a name that
            ' GetLayerNames returned.
            Dim pFL = LayerLookup.GrabLayer(LayName)
            pFC = pFL.FeatureClass

            ' When KeyTable.ew returns False, the message it wrote into sMsg is shown in the
            ' result form, offset 20 pixels up and left of the wizard. The wizard then closes
            ' without marking anything.
            If Not (KeyTable.ew(pFC, sMsg, Nothing)) Then
                messform.ResultLabel.Text = sMsg
                messform.StartPosition = FormStartPosition.Manual
                messform.Left = Me.Left - 20
                messform.Top = Me.Top - 20
                messform.Owner = Me.Owner
                Dim dlgresult As System.Windows.Forms.DialogResult = messform.ShowDialog
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If


            Message = ResourceLoader.ane(155480)
            pFCC = DialogHelper.ShowMessage(Message, SetName, True)
            ' FeatureCount(Nothing) counts every feature in the class. If the KeyTable.gc result
            ' is False, the run stops after the closing message pair, and no result form is shown.
            If Not (KeyTable.gc(KeyTable.fc(100, pFC.FeatureCount(Nothing)))) Then
                Dim IsLayerAdded As Boolean = NativeMethods.ht(SetName)
                Message = ResourceLoader.ane(54127)
                pFCC = DialogHelper.ShowMessage(Message, SetName, True)
                Message = ResourceLoader.ane(54036)
                pFCC = DialogHelper.ShowMessage(Message, "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim MarkIDValue As String
            ' The chosen field name, not its index, is what MarkDuplicates receives;
            ' IdOption.Checked is passed alongside as a flag.
            MarkIDValue = Me.FieldCombo.Text


            Success = DuplicateFinder.MarkDuplicates(pFC, MarkIDValue, Me.IdOption.Checked, ResourceLoader.ane(62355))
            If Success Then
                messform.ResultLabel.Text = ResourceLoader.ane(137087)
                Message = ResourceLoader.ane(54127)
                pFCC = DialogHelper.ShowMessage(Message, SetName, True)
                Message = ResourceLoader.ane(54036)
                pFCC = DialogHelper.ShowMessage(Message, "", False)
            Else
                ' On failure, any text left in sMsg by the earlier KeyTable.ew call is preferred;
                ' otherwise a generic resource message is shown.
                If sMsg = String.Empty Then
                    messform.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    messform.ResultLabel.Text = sMsg
                End If

                ' Success and failure differ only in the first status message; both paths end with
                ' the same closing ShowMessage call, empty title and False.
                Message = ResourceLoader.ane(54021)
                pFCC = DialogHelper.ShowMessage(Message, SetName, True)
                Message = ResourceLoader.ane(54036)
                pFCC = DialogHelper.ShowMessage(Message, "", False)
            End If


            messform.StartPosition = FormStartPosition.Manual
            messform.Left = Me.Left
            messform.Top = Me.Top
            messform.Owner = Me.Owner
            messform.ShowDialog()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' Runs on every path, including the Exit Sub returns inside the Try, so the result
            ' form is always disposed once created.
            If messform IsNot Nothing Then messform.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Changing the layer makes the field controls visible, repopulates the field list for the new
    ''' layer and re-evaluates whether Finish may be enabled.
    ''' </summary>
    Private Sub LayerCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerCombo.SelectedIndexChanged

        Dim pFeatLay As IFeatureLayer
        pFeatLay = LayerLookup.GrabLayer(LayerCombo.Text)
        Dim pGeoDS As IGeoDataset
        pGeoDS = pFeatLay.FeatureClass
        Dim pSpatRef As ISpatialReference
        pSpatRef = pGeoDS.SpatialReference


        FieldHintLabel.Visible = True
        FieldCombo.Visible = True
        Me.FillFieldList(LayerCombo.Text)
        Me.UpdateFinishButton()
        Dim pLayCol As New Collection

        FieldHintLabel.Visible = True

        UpdateFinishButton()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim txBox As TextBox
        txBox = sender
        ' A True result from FilterNumericKey marks the key as handled, which stops the character
        ' from reaching the text box.
        e.Handled = NativeMethods.FilterNumericKey(txBox, e.KeyChar, False)

    End Sub
#Region " Enable/Disable next button "
    ''' <summary>
    ''' Finish on the current page is enabled only when a layer index is selected and the field text
    ''' is non-empty. For example, a selected layer with a blank field keeps Finish disabled.
    ''' </summary>
    Private Sub UpdateFinishButton()
        Dim sMsg As String = String.Empty
        If LayerCombo.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.FieldCombo.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If


        Me.MainWizard.CurrentPage.FinishEnabled = True


    End Sub

#End Region


    ''' <summary>
    ''' The list is cleared first so that switching layers never mixes field names. Names are then
    ''' added in field index order, from 0 to FieldCount - 1.
    ''' </summary>
    Private Sub FillFieldList(ByVal sLayerName As String)
        Dim pFeatLay As IFeatureLayer
        Dim pFeatCls As IFeatureClass
        Dim i As Integer
        Dim pFields As IFields
        Dim pField As IField = Nothing
        pFeatLay = LayerLookup.GrabLayer(sLayerName)
        pFeatCls = pFeatLay.FeatureClass
        pFields = pFeatCls.Fields
        Me.FieldCombo.Items.Clear()
        For i = 0 To pFields.FieldCount - 1
            pField = pFields.Field(i)
            Me.FieldCombo.Items.Add(pField.Name)
        Next i
    End Sub

    ''' <summary>
    ''' Picking a field can be the last missing input, so the Finish state is re-evaluated here.
    ''' </summary>
    Private Sub FieldCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FieldCombo.SelectedIndexChanged
        Call Me.UpdateFinishButton()
    End Sub

End Class
End Namespace
