' Runs a multi-page wizard that turns a polygon layer from the current map view into a polyline
' feature class, and can also write a second class for overlaps. The constructor fills the layer
' list. Picking a layer sets the fuzzy tolerance, its units label and the field list. Choosing an
' output through SelectOutputClass fills pBoundary, or pOverlap for the overlap class. The field
' and overlap pages are checked again whenever their controls change and when the wizard moves on,
' which switches Next and Finish on or off. Finish deletes any outputs marked for replacement,
' checks the input and the feature limit, runs PolygonGeneralizer.ConvertToPolylines, adds the
' results to the focus map, writes the log and shows a result form.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
Public Class PolygonToPolylineAdvancedWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Default tolerance of the selected layer's feature class, in that layer's units, set each
    ''' time the layer changes.
    ''' </summary>
    Dim dbUnitsFuzzy As Double
    ''' <summary>
    ''' Boundary output picked on the layer page; Finish reads its fullName for the output name and
    ''' its classReplace and location fields to delete an existing class first.
    ''' </summary>
    Dim pBoundary As AppContext.DatasetNameInfo
    ''' <summary>
    ''' Overlap output picked on the overlap page; Finish reads it only when OverlapCheckBox is
    ''' checked.
    ''' </summary>
    Dim pOverlap As AppContext.DatasetNameInfo

#Region " Lifetime Management "
    ''' <summary>
    ''' Weak references to each wizard instance built, so that keeping the list does not keep a
    ''' closed form alive.
    ''' </summary>
    Private Shared sm_FormCollection As New List(Of WeakReference)

    Public Sub New()
        MyBase.New()
        hookUpLifespanInterest(Me)

        'Call to pump events
        System.Windows.Forms.Application.DoEvents()

        'The InitializeComponent() call is required for Windows Forms designer support.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        Dim sLayers As New Collection
        ' The layer type passed to the lookup comes from a resource string, and the result is a
        ' 1-based Collection.
        Dim sLayerType As String = ResourceLoader.GetString(9171)
        sLayers = LayerLookup.GetLayersFromCurrentView(sLayerType)
        ' A missing collection and an empty one both show the same message and close the form
        ' before the combo or help texts are set up.
        If sLayers Is Nothing Then
            MsgBox("No suitable polygon layers found.", , "Error")
            Me.Close()
            Exit Sub
        End If
        If sLayers.Count = 0 Then
            Dim b As MsgBoxResult = _
            MsgBox("No suitable polygon layers found.", , "Error")
            Me.Close()
            Exit Sub
        End If

        Dim i As Integer
        ' Collection items start at index 1, so the loop runs from 1 to Count rather than from 0.
        For i = 1 To sLayers.Count
            Dim iIndex As Integer = cmbLay.Items.Add(sLayers.Item(i))
        Next

        ' All three pages share this text, and ValidateFieldPage puts it back in labDescription
        ' when the tolerance is valid and gives no warning.
        Me.LayerPage.HelpText = "Select Fuzzy Tolerance" & vbNewLine & "choose the most common example - the Map window uses the Fuzzy" & vbNewLine & "to improve the cursor's ability to snap to the closest vertex"

        Me.FieldPage.HelpText = Me.LayerPage.HelpText
        Me.OverlapPage.HelpText = Me.LayerPage.HelpText

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Shared Sub hookUpLifespanInterest(ByVal o As Object)
        ' Dead entries are compacted only when Count equals Capacity, which is just before Add
        ' would grow the list. Live entries are shifted down in order to iIndex, the tail is
        ' removed and Capacity is trimmed. Example: capacity 4 holding live, dead, live, dead
        ' leaves iIndex at 2 and a list of two live entries with capacity 2. Add then grows it by
        ' the usual List rule. If no entry is dead, nothing is removed and Add simply grows the
        ' list.
        SyncLock sm_FormCollection
            If sm_FormCollection.Count = sm_FormCollection.Capacity Then
                Dim iIndex As Integer = 0
                For iCount As Integer = 0 To sm_FormCollection.Count - 1
                    Dim wr As WeakReference = sm_FormCollection(iCount)
                    If wr.IsAlive = True Then
                        If Not iCount = iIndex Then
                            sm_FormCollection(iIndex) = sm_FormCollection(iCount)
                        End If
                        iIndex += 1
                    End If
                Next

                'This removes all the dead WR at the end of the list. This is far more efficient then doing
                'a remove for each dead WR.
                sm_FormCollection.RemoveRange(iIndex, sm_FormCollection.Count - iIndex)
                sm_FormCollection.Capacity = sm_FormCollection.Count
            End If
            'The Add will force a Capacity expansion if needed. This is exactly what List<T> does so we will just
            'leverage that logic.
            sm_FormCollection.Add(New WeakReference(o))
        End SyncLock
    End Sub
#End Region

    ''' <summary>
    ''' F1 and the wizard's Help button open the same help topic, passing the window handle as an
    ''' integer.
    ''' </summary>
    Private Sub PolygonToPolylineAdvancedWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Dim sHelp As String = ResourceLoader.GetString(286786)
                HelpNative.ShowHelp(Me.Handle.ToInt32, sHelp)
        End Select
    End Sub

    Private Sub PolygonToPolylineAdvancedWizard_HelpClick() Handles MainWizard.HelpClick
        Dim sHelp As String = ResourceLoader.GetString(286786)
        HelpNative.ShowHelp(Me.Handle.ToInt32, sHelp)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancel asks for confirmation, and only a Yes answer closes the form.
        Dim result As MsgBoxResult = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ResourceLoader.GetString(203440))
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checks the page being left. The FieldPage branch returns early, and leaving the layer page
    ''' needs no check here because CheckLayerPage already controls its Next button.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If page Is FieldPage Then
            ValidateFieldPage()
            Exit Sub
        End If
        If page Is OverlapPage Then
            ValidateOverlapPage()
        End If
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim bOverlaps As Boolean
        Dim dbFuzzy As Double
        Dim frmResult As ResultLogoForm
        Dim pOverlapClass As IFeatureClass, pInClass As IFeatureClass
        Dim pLayer As IFeatureLayer
        Dim pOutClass As IFeatureClass
        Dim sCaption, sLayer, sOverlapName, sField, sMessage, sOutName As String
        Dim bResult As Boolean
        Dim sLogText As String
        Dim bNewLine As Boolean
        Dim sLogText2 As String
        Try
            sCaption = Me.Text
            sLayer = cmbLay.Text
            sField = cmbField.Text
            sOutName = pBoundary.fullName
            ' The old boundary class is deleted before any other work. If that fails, the error is
            ' shown in red and txtResult is cleared, so the output must be picked again and
            ' CheckLayerPage will keep Next off until it is.
            If pBoundary.classReplace Then
                If Not AppContext.DeleteExistingClass(pBoundary.locationPath, pBoundary.baseName, pBoundary.locationCategory) Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & pBoundary.fullName & ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' CDbl throws on text it cannot parse, and the Catch block below then shows the
            ' message with the wizard still open.
            dbFuzzy = CDbl(FuzzyTextBox.Text)
            If OverlapCheckBox.Checked Then
                bOverlaps = True
                sOverlapName = pOverlap.fullName
            Else
                bOverlaps = False
                sOverlapName = ""
            End If

            ' AndAlso means pOverlap is read only when overlaps are requested. If deletion fails,
            ' clearing OverlapTextBox makes ValidateOverlapPage turn Finish off until a new
            ' overlap output is chosen.
            If bOverlaps AndAlso pOverlap.classReplace Then
                If Not AppContext.DeleteExistingClass(pOverlap.locationPath, pOverlap.baseName, pOverlap.locationCategory) Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & pOverlap.fullName & ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    OverlapTextBox.Text = ""
                    ValidateOverlapPage()
                    Exit Sub
                End If
            End If

            sMessage = String.Empty
            frmResult = New ResultLogoForm
            frmResult.Text = sCaption
            ' Both output references start as Nothing. After conversion, each is tested for
            ' Nothing before it is added to the map.
            pOutClass = Nothing
            pLayer = LayerLookup.GetFeatureLayerByName(sLayer)
            pInClass = pLayer.FeatureClass
            pOverlapClass = Nothing
            ' ValidateInput puts its reason in sMessage. On failure the reason is shown in a
            ' result form offset 20 pixels up and left, and the wizard closes without writing the
            ' log.
            If Not KeyTable.ValidateInput(pInClass, sMessage, Nothing) Then
                frmResult.ResultLabel.Text = sMessage
                frmResult.StartPosition = FormStartPosition.Manual
                frmResult.Left = Me.Left - 20
                frmResult.Top = Me.Top - 20
                frmResult.Owner = Me.Owner
                frmResult.ShowDialog()
                frmResult.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Opens the log entry for this run with the caption as its heading.
            sLogText = ResourceLoader.GetString(155480)
            bNewLine = True
            DialogHelper.WriteLog(sLogText, sCaption, bNewLine)
            ' The feature count of the input class goes through GetFeatureLimit and IsWithinLimit.
            ' If it is over the limit, a license notice is shown, two log entries are written, and
            ' the wizard closes without converting.
            If Not KeyTable.IsWithinLimit(KeyTable.GetFeatureLimit(100, pInClass.FeatureCount(Nothing))) Then
                bResult = NativeMethods.ShowLicenseNotice(sCaption)
                sLogText = ResourceLoader.GetString(54127)
                bNewLine = True
                DialogHelper.WriteLog(sLogText, sCaption, bNewLine)
                DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
                frmResult.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' The fuzzy tolerance, label field, overlap flag and overlap name from the pages drive
            ' the conversion.
            pOutClass = PolygonGeneralizer.ConvertToPolylines(pInClass, sOutName, dbFuzzy, sField, bOverlaps, sOverlapName, pOverlapClass)
            ' On success the boundary output is added to the focus map, and the overlap class is
            ' added only when overlaps were requested and the class exists.
            If pOutClass IsNot Nothing Then
                LayerLookup.AddFeatureClassToMap(pOutClass, pMap)
                If bOverlaps Then
                    If pOverlapClass IsNot Nothing Then
                        LayerLookup.AddFeatureClassToMap(pOverlapClass, pMap)
                    End If
                End If
                frmResult.ResultLabel.Text = ResourceLoader.GetString(137087)
                sLogText = ResourceLoader.GetString(54127)
                bNewLine = True
                DialogHelper.WriteLog(sLogText, sCaption, bNewLine)
                sLogText = ResourceLoader.GetString(54036)
                sLogText2 = ""
                bNewLine = False
                DialogHelper.WriteLog(sLogText, sLogText2, bNewLine)
            Else
                ' Here sMessage still holds whatever ValidateInput left, which is normally empty,
                ' so the generic failure text from resources is shown.
                If sMessage = String.Empty Then
                    frmResult.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    frmResult.ResultLabel.Text = sMessage
                End If
                sLogText2 = ResourceLoader.GetString(54021)
                bNewLine = True
                DialogHelper.WriteLog(sLogText2, sCaption, bNewLine)
                sLogText2 = ResourceLoader.GetString(54036)
                sLogText = ""
                bNewLine = False
                DialogHelper.WriteLog(sLogText2, sLogText, bNewLine)
            End If

            ' Unlike the validation failure above, the result form is placed exactly over the
            ' wizard.
            frmResult.StartPosition = FormStartPosition.Manual
            frmResult.Left = Me.Left
            frmResult.Top = Me.Top
            frmResult.Owner = Me.Owner
            frmResult.ShowDialog()
            frmResult.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' A new layer shows the output controls and sets the tolerance from the class default,
    ''' formatted with a resource format string. It also sets the units label from the spatial
    ''' reference, refills the field list and checks the layer page again.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        LayerStatusLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim pFeatureClass As IFeatureClass
        Dim pLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialRef As ISpatialReference2
        pLayer = LayerLookup.GetFeatureLayerByName(cmbLay.Text)
        pFeatureClass = pLayer.FeatureClass
        dbUnitsFuzzy = NativeMethods.GetDefaultTolerance(pFeatureClass)
        FuzzyTextBox.Text = dbUnitsFuzzy.ToString(ResourceLoader.GetString(227366))
        pGeoDataset = CType(pFeatureClass, IGeoDataset)
        pSpatialRef = CType(pGeoDataset.SpatialReference, ISpatialReference2)
        FuzzyUnitsLabel.Text = NativeMethods.GetUnitsName(pSpatialRef)
        Me.FillFields(cmbLay.Text)
        CheckLayerPage()
    End Sub

    ''' <summary>
    ''' An output can only be picked after a layer is chosen. If the selection is cancelled,
    ''' txtResult is cleared and Next is turned off.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim sTitle As String
        Dim frm As Form
        If cmbLay.SelectedIndex < 0 Then
            Dim b As MsgBoxResult = MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        sTitle = ResourceLoader.GetString(203880)
        frm = Me
        If AppContext.SelectOutputClass(sTitle, pBoundary, frm) Then
            txtResult.Text = pBoundary.fullName
        Else
            txtResult.Text = String.Empty
        End If
        CheckLayerPage()
    End Sub

    ''' <summary>
    ''' Next is turned on only when a layer is selected and an output name is present. For example,
    ''' a layer with an empty txtResult keeps Next off.
    ''' </summary>
    Private Sub CheckLayerPage()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub FuzzyTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FuzzyTextBox.KeyPress
        Dim cKey As Char
        Dim txt As TextBox = CType(sender, TextBox)
        cKey = e.KeyChar
        ' Setting Handled to True drops the key, so only keys that IsInvalidNumericKey accepts
        ' reach the box.
        e.Handled = NativeMethods.IsInvalidNumericKey(txt, cKey, False)
    End Sub

    Private Sub FuzzyTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuzzyTextBox.TextChanged
        ValidateFieldPage()
    End Sub

    ''' <summary>
    ''' Sets the tolerance again from the selected layer's class default, using the same format as a
    ''' layer change. With no layer selected it only checks the page.
    ''' </summary>
    Private Sub FuzzyResetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuzzyResetButton.Click
        Dim dbTolerance As Double
        Dim pFeatureClass As IFeatureClass
        Dim pLayer As IFeatureLayer
        If Not cmbLay.SelectedIndex = -1 Then
            pLayer = LayerLookup.GetFeatureLayerByName(cmbLay.Text)
            pFeatureClass = pLayer.FeatureClass
            dbTolerance = NativeMethods.GetDefaultTolerance(pFeatureClass)
            FuzzyTextBox.Text = dbTolerance.ToString(ResourceLoader.GetString(227366))
        End If
        ValidateFieldPage()
    End Sub

    ''' <summary>
    ''' The tolerance is checked only when a layer is selected. A valid tolerance with a message
    ''' shows that message in red as a warning but still lets Next turn on. An invalid one turns
    ''' Next off whatever the field. After that a field must be chosen, so a valid tolerance with no
    ''' field still leaves Next off.
    ''' </summary>
    Private Sub ValidateFieldPage()
        Dim sMessage As String = String.Empty
        Dim bValid As Boolean
        If Not cmbLay.SelectedIndex = -1 Then
            bValid = AppContext.ValidateTolerance(cmbLay.Text, FuzzyTextBox.Text, sMessage)
            If bValid Then
                If sMessage.Length > 0 Then
                    MainWizard.labDescription.Text = sMessage
                    MainWizard.labDescription.ForeColor = Color.Red
                Else
                    MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                    MainWizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                MainWizard.labDescription.Text = sMessage
                MainWizard.labDescription.ForeColor = Color.Red
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If
        If cmbField.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' The overlap controls are shown only when the box is checked. Unchecking it lets
    ''' ValidateOverlapPage turn Finish back on.
    ''' </summary>
    Private Sub OverlapCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverlapCheckBox.CheckedChanged
        If OverlapCheckBox.Checked Then
            OverlapTextBox.Visible = True
            cmdOverlapShape.Visible = True
            labOverlaps.Visible = True
        Else
            OverlapTextBox.Visible = False
            cmdOverlapShape.Visible = False
            labOverlaps.Visible = False
        End If
        ValidateOverlapPage()
    End Sub

    Private Sub cmdOverlapShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOverlapShape.Click
        Dim sTitle As String = ResourceLoader.GetString(277329)
        Dim frm As Form = Me
        ' If the selection is cancelled, the earlier overlap name stays in the box.
        If AppContext.SelectOutputClass(sTitle, pOverlap, frm) Then
            OverlapTextBox.Text = pOverlap.fullName
        End If
        ' A matching name sets the warning text, and ValidateOverlapPage then disables Finish.
        If OverlapTextBox.Text = txtResult.Text Then
            MainWizard.labDescription.Text = ResourceLoader.GetString(263562)
            MainWizard.labDescription.ForeColor = Color.Red
        End If
        ValidateOverlapPage()
    End Sub

    ''' <summary>
    ''' Finish is disabled only when overlaps are requested and no overlap output has been chosen,
    ''' or the overlap output matches the boundary output.
    ''' </summary>
    Private Sub ValidateOverlapPage()
        If OverlapCheckBox.Checked Then
            If OverlapTextBox.Text = String.Empty OrElse OverlapTextBox.Text = txtResult.Text Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Fills cmbField from the chosen layer's fields. It keeps fields whose type value is not above
    ''' esriFieldTypeString, plus the object ID field. Errors are swallowed, so the list may be left
    ''' partly filled. The Finally block always passes each object to ReleaseComObject, including
    ''' pField, which is still Nothing when the class has no fields.
    ''' </summary>
    Private Sub FillFields(ByVal sLayerName As String)
        Dim pLayer As IFeatureLayer
        Dim i As Integer
        Dim pField As IField = Nothing
        pLayer = LayerLookup.GetFeatureLayerByName(sLayerName)
        Dim pFields As IFields
        Dim pFeatureClass As IFeatureClass = pLayer.FeatureClass
        pFields = pFeatureClass.Fields
        Dim pRelease As Object
        Try
            cmbField.Items.Clear()
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                If pField.Type <= esriFieldType.esriFieldTypeString Or pField.Type = esriFieldType.esriFieldTypeOID Then
                    Dim iIndex As Integer = cmbField.Items.Add(pField.Name)
                End If
            Next
        Catch ex As Exception
        Finally
            pRelease = pLayer
            NativeMethods.ReleaseComObject(pRelease)
            pRelease = pFeatureClass
            NativeMethods.ReleaseComObject(pRelease)
            pRelease = pFields
            NativeMethods.ReleaseComObject(pRelease)
            pRelease = pField
            NativeMethods.ReleaseComObject(pRelease)
        End Try
    End Sub

    ''' <summary>
    ''' A change of field can enable or disable Next, so the field page is checked again.
    ''' </summary>
    Private Sub cmbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        ValidateFieldPage()
    End Sub

End Class
End Namespace
