' Runs a two-page wizard that splits one map feature layer by the polygons of a second layer and
' writes the pieces to a chosen workspace. The constructor fills the first combo box with every
' feature layer and the second with polygon layers only. Page one pairs the layer to split with an
' output workspace, held in mDataSetName, and NextEnabled allows moving on only when both are set.
' Page two's polygon choice fills the field list, tolerance and units, and finishVisible gates
' Finish. FinishClick checks the input, calls BufferBuilder.splitByLocation and shows the outcome
' in a ResultLogoForm before closing.
Imports App

Namespace JalneVik
Public Class SplitByLocationWizard
    ''' <summary>
    ''' Output workspace filled in by cmdOut_Click: wsValid gates the Next button, wsCategory
    ''' selects the loading message, and wsName is the destination passed to the split.
    ''' </summary>
    Private mDataSetName As AppContext.WorkspaceInfo
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Application.DoEvents()
        Me.InitializeComponent()
        Dim i As Integer
        ' This empty Collection is replaced straight away by the one LoadFeatLayers returns.
        Dim pColls As New Collection
        '
        'code to load the feature layers (of any geometry: points, lines and polygons can be split)
        pColls = LayerLookup.LoadFeatLayers("")
        ' With no feature layers the form is closed before either combo box is filled.
        If pColls Is Nothing Then
            MsgBox(JalneVik.FEAT_LYR_ERRMSG, MsgBoxStyle.OkOnly, JalneVik.INF_MSG9)
            Me.Close()
            Exit Sub
        End If
        ' An empty result is treated the same as Nothing, so the user sees one message for both
        ' cases.
        If pColls.Count = 0 Then
            Dim vResult As MsgBoxResult = MsgBox(JalneVik.FEAT_LYR_ERRMSG, MsgBoxStyle.OkOnly, JalneVik.INF_MSG9)
            '
            Me.Close()
            Exit Sub
        End If
        '
        For i = 1 To pColls.Count
            ' Items in a VB Collection are numbered from 1, so the loop runs from 1 to Count.
            Me.cmbLay.Items.Add(pColls.Item(i))
        Next i
        'loading layers containing polygon featureclasses
        pColls = LayerLookup.LoadFeatLayers(FILTER_POLYGON)
        ' This check runs after cmbLay has been filled, so the wizard still closes if the map has
        ' layers to split but no polygon layer to split them by.
        If pColls Is Nothing Then
            Dim vResult As MsgBoxResult = MsgBox(JalneVik.FEAT_LYR_ERRMSG, MsgBoxStyle.OkOnly, JalneVik.INF_MSG9)
            '
            Me.Close()
            Exit Sub
        End If
        If pColls.Count = 0 Then
            Dim vResult As MsgBoxResult = MsgBox(JalneVik.FEAT_LYR_ERRMSG, MsgBoxStyle.OkOnly, JalneVik.INF_MSG9)
            '
            Me.Close()
            Exit Sub
        End If
        '
        For i = 1 To pColls.Count
            Me.cmbLay1.Items.Add(pColls.Item(i))
        Next i
        '
        Me.WizardPage1.HelpText = "Select the layer that you want to split and enter a name for the result shapefile that will be used."
        Me.WizardPage2.HelpText = "Choose the polygon layer to use for defining the workspace, the field within this layer to be used for splitting the layer and a prefix to be used for result shapefiles. Check the ""Open result layer"" if you want to open them in ArcMap."
    End Sub
    ''' <summary>
    ''' F1 key shows the help
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmSplitLyrByLocationWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' The form's window handle is passed as an Int32 so the help article opens over this
            ' wizard.
            Call HelpNative.showArcMapKBArticle(Me.Handle.ToInt32, HELPFOLDER_ID)
        End If
    End Sub
    ''' <summary>
    ''' Help button click
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call HelpNative.showArcMapKBArticle(Me.Handle.ToInt32, HELPFOLDER_ID)
    End Sub
    ''' <summary>
    ''' Cancel button event handler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim vResult As MsgBoxResult = MsgBox(JalneVik.CANCEL_MSG, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, JalneVik.CANCEL_CAPTION)
        ' Any answer other than Yes leaves the wizard open with its choices unchanged.
        If vResult <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        '
        Me.Close()
    End Sub
    ''' <summary>
    ''' Move next function
    ''' </summary>
    ''' <param name="Page"></param>
    ''' <remarks></remarks>
    Private Sub _Wizard1_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' On the second page, Finish is worked out again from the current cmbLay1 selection,
        ' because the page's flag may not match a choice made earlier.
        If Page Is WizardPage2 Then
            Me.finishVisible()
        End If
    End Sub
    ''' <summary>
    ''' Do the processing here
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass1 As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim sLayerName As String
        Dim sDSName As String
        Dim sLayerToBeSplitName As String
        Dim sLayerToBeUsedFor As String
        Dim dFuzzyTolerance As Double
        Dim sResult As Boolean


        Try
            'code to do processing as per the options selected
            sLayerName = Me.Text
            sLayerToBeSplitName = cmbLay.Text
            sLayerToBeUsedFor = cmbLay1.Text
            sDSName = String.Empty
            sLayerName = Me.Text

            ' CDbl raises on empty or non-numeric text. The Catch then shows its message and ends
            ' the handler with no result window.
            dFuzzyTolerance = CDbl(Me._txtFuzzy.Text)
            Dim sUnits As String = String.Empty
            ' The workspace category picks one of four loading messages, and any category other
            ' than the three named ones takes the last message.
            If mDataSetName.wsCategory = pGeodatabaseFile Then
                sUnits = LOADING_FDB_MSG
            ElseIf mDataSetName.wsCategory = pFeatureDataset Then
                sUnits = LOADING_FD_MSG
            ElseIf mDataSetName.wsCategory = pShapefileFolder Then
                sUnits = LOADING_FTR_MSG
            Else
                sUnits = LOADING_PGDB_MSG
            End If
            Dim bCheckLoad As Boolean = Me._chkLoad.Checked
            Dim sMessage As String = String.Empty
            '
            'formatting the result
            Dim e As New ResultLogoForm
            e.Text = sLayerName
            ' Both layers are found through LayerLookup by the names shown in their combo boxes.
            pFeatLayer = LayerLookup.GetFeatureLayer(sLayerToBeSplitName)
            pFeatClass = pFeatLayer.FeatureClass
            pFeatLayer1 = LayerLookup.GetFeatureLayer(sLayerToBeUsedFor)
            pFeatClass1 = pFeatLayer1.FeatureClass
            ' When the schema check fails, sMessage carries the reason. It is shown in a result
            ' window placed 20 pixels up and left of the wizard, and the wizard closes without
            ' splitting.
            If KeyTable.getInputSchemaName(pFeatClass, sMessage, Nothing) = False Then
                e.ResultLabel.Text = sMessage
                e.StartPosition = FormStartPosition.Manual
                e.Left = Me.Left - 20
                e.Top = Me.Top - 20
                e.Owner = Me.Owner
                e.ShowDialog()
                e.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            'Checking feature count
            Dim vValueSet As Boolean = DialogHelper.ValidateShowWindow(LOADING_FEATCLASS_MSG, sLayerName, True)
            ' The full feature count is taken, since Nothing means no filter, and is judged
            ' together with 100 by getFeatureCountStatus. If the count is not accepted, the
            ' progress window is moved to finish and then blank, and the wizard closes without
            ' splitting.
            If KeyTable.IsCountAccepted(KeyTable.getFeatureCountStatus(100, pFeatClass.FeatureCount(Nothing))) = False Then
                Dim bReturn As Boolean = NativeMethods.deletePath(sLayerName)
                '
                vValueSet = DialogHelper.ValidateShowWindow(MSG_BOX_FINISH, sLayerName, True)
                vValueSet = DialogHelper.ValidateShowWindow(MSG_BOX_BLANK, "", False)
                e.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            'Doing processing here
            sResult = BufferBuilder.splitByLocation(pFeatClass, pFeatClass1, _
            mDataSetName.wsName, dFuzzyTolerance, _txtPrefix.Text, _lstFields.Text, bCheckLoad, pMap)
            ' sMessage is filled only by getInputSchemaName, so a failed split shows the generic
            ' error unless that check left text behind. Each branch moves the progress window to
            ' finish or error, then blanks it.
            If sResult = True Then
                e.ResultLabel.Text = SUCCESS_MSG
                Dim vCleared = DialogHelper.ValidateShowWindow(MSG_BOX_FINISH, sLayerName, True)
                Dim vFilter = DialogHelper.ValidateShowWindow(MSG_BOX_BLANK, "", False)
            ElseIf sMessage = String.Empty Then
                e.ResultLabel.Text = ERR_PROC_UNSUCCESS
                Dim Val = DialogHelper.ValidateShowWindow(MSG_BOX_ERROR, sLayerName, True)
                Val = DialogHelper.ValidateShowWindow(MSG_BOX_BLANK, "", False)
            Else
                e.ResultLabel.Text = sMessage
                Dim vValue = DialogHelper.ValidateShowWindow(MSG_BOX_ERROR, sLayerName, True)
                vValue = DialogHelper.ValidateShowWindow(MSG_BOX_BLANK, "", False)
            End If
            ' Unlike the schema-failure window, this result window opens exactly at the wizard's
            ' position.
            e.StartPosition = FormStartPosition.Manual
            e.Left = Me.Left
            e.Top = Me.Top
            e.Owner = Me.Owner
            Dim vDialog As DialogResult = e.ShowDialog()
            e.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' The progress window is cleared first so it does not stay on screen behind the error
            ' box.
            DialogHelper.ValidateShowWindow(MSG_BOX_BLANK, "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            '
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Choosing a layer reveals the output-workspace controls and sets the result prefix to the
        ' layer name.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me._txtPrefix.Text = Me.cmbLay.Text
        ' These fields come from the layer to split. Choosing a polygon layer on page two replaces
        ' them.
        Call loadShapefields(cmbLay.Text)
        '
        Call NextEnabled()
    End Sub

    Private Sub cmdOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(INPUT_SHP_ERR, MsgBoxStyle.OkOnly, JalneVik.ERR_CAPTION)
            Exit Sub
        End If

        Dim infilter As String = FILTER_FOLDER
        ' getInputNameOnly fills mDataSetName. On failure the text box is cleared, but Next still
        ' follows mDataSetName.wsValid, not the text.
        If AppContext.getInputNameOnly(infilter, mDataSetName, Me) = True Then
            Me.txtResult.Text = mDataSetName.wsName
        Else
            Me.txtResult.Text = String.Empty
        End If
        '
        Call NextEnabled()
    End Sub
    '
    Private Sub NextEnabled()
        ' Next is enabled only when a layer to split is selected and the chosen workspace is
        ' valid.
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled() = False
        Else
            If mDataSetName.wsValid = False Then
                Me.Wizard1.CurrentPage.NextEnabled() = False
            Else
                Me.Wizard1.CurrentPage.NextEnabled() = True

            End If
        End If
    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        If Me.cmbLay1.SelectedIndex <> -1 Then
            Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GetFeatureLayer(Me.cmbLay.Text)
            Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatLayer.FeatureClass
            ' The tolerances of both layers are compared and the larger becomes the default fuzzy
            ' tolerance. For example, 0.001 and 0.01 give 0.01, formatted with SRC_FORMAT, and
            ' equal values keep the first layer's.
            Dim dTolerance As Double = NativeMethods.loadTolerance(pFeatClass)
            Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset = pFeatClass
            '
            Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference2 = pGeoDS.SpatialReference
            ' The units label describes the spatial reference of the layer being split, not the
            ' polygon layer.
            Me._lblUnits.Text = NativeMethods.getSpatRefName(pSpatRef)

            pFeatLayer = LayerLookup.GetFeatureLayer(cmbLay1.Text)
            pFeatClass = pFeatLayer.FeatureClass
            Dim dTolerance1 As Double = NativeMethods.loadTolerance(pFeatClass)
            If dTolerance1 > dTolerance Then
                _txtFuzzy.Text = dTolerance1.ToString(SRC_FORMAT)
            Else
                _txtFuzzy.Text = dTolerance.ToString(SRC_FORMAT)
            End If
            ' The field list is reloaded from the polygon layer, whose field is passed to the
            ' split.
            Call loadShapefields(cmbLay1.Text)
            Me.labS3.Visible = True
            Me._labPrefix.Visible = True
            Me._labField.Visible = True
            Me._txtPrefix.Visible = True
            Me._lstFields.Visible = True
            Me.labS4.Visible = True
            Me._txtFuzzy.Visible = True
            Me._lblUnits.Visible = True
            Me._chkLoad.Visible = True
        End If
        ' This runs even when nothing is selected, so clearing the polygon layer disables Finish.
        Call finishVisible()
    End Sub
    ''' <summary>
    ''' can the finish button be enabled
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub finishVisible()
        ' Finish depends only on a polygon layer being selected. Tolerance, prefix and field are
        ' not checked here.
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled() = False
        Else
            Me.Wizard1.CurrentPage.FinishEnabled() = True
        End If
    End Sub
    ''' <summary>
    ''' code to load shapefields in a combobox
    ''' </summary>
    ''' <param name="sLayName"></param>
    ''' <remarks></remarks>
    Private Sub loadShapefields(ByVal sLayName As String)
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GetFeatureLayer(sLayName)
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim i As Integer
        '
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatLayer.FeatureClass
        pFields = pFeatClass.Fields
        Me._lstFields.Items.Clear()

        For i = 0 To pFields.FieldCount - 1
            pField = pFields.Field(i)
            ' Geometry, ObjectID and Blob fields are left out, so only attribute fields can be
            ' chosen.
            If pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry And pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID And pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob Then
                _lstFields.Items.Add(pField.Name)
            End If
            ' This test is separate from the one above, so each string field becomes the current
            ' text in turn and the last string field in the class is the one left showing.
            If pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                _lstFields.Text = pField.Name

            End If
        Next i
        '

    End Sub

    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _txtFuzzy.KeyPress
        Dim strTxt As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        ' AllowNumberInput's result is used as Handled: True swallows the keystroke and False lets
        ' it reach the box.
        e.Handled = NativeMethods.AllowNumberInput(strTxt, e.KeyChar, False)


    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtFuzzy.TextChanged
        ' Finish is checked again after every edit, though the answer depends only on the cmbLay1
        ' selection.
        finishVisible()
    End Sub
End Class
End Namespace
