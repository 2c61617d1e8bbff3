' A wizard form that takes a feature layer from the focused map, two of its attribute fields, a
' direction option and a unit option, and produces a new feature class through
' calcu4points2LinesDirDist, which is then added to the map. Choosing a layer fills the two field
' combos and reveals the remaining controls. SetFinishEnabled keeps Next disabled until a layer,
' an output path and both fields are chosen, and reaching the second page enables Finish.
' FinishClick turns the option buttons into a direction tag and a unit keyword, checks the input's
' fields and feature count, runs the calculation and reports the outcome in a result dialog before
' closing. ResultShapeFile, filled by the output button, is the state the finish step depends on.
Namespace JalneVik
Public Class Points2LinesDirDistWizard
    ''' <summary>
    ''' Filled by getLayerSavePath in cmdResultShape_Click; FinishClick uses its fullName as the
    ''' output name and, when classReplace is set, checks that the target still exists.
    ''' </summary>
    Private ResultShapeFile As App.AppContext.DatasetNameInfo
    Private InputShapeFile As App.AppContext.DatasetNameInfo

    Public Sub New()
        Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        '///FILL combo LayerList
        Dim colLayers1 As New Collection
        ' The returned Collection is 1-based, which is why the loop below runs from 1 to Count.
        colLayers1 = App.LayerLookup.FillComboFI("FEATURELAYER")

        ' A null result and an empty collection are treated alike: the same message is shown and
        ' the wizard closes before any controls are filled.
        If colLayers1 Is Nothing Then
            MsgBox(pub_ETPara.GetETParameter(117), MsgBoxStyle.OkOnly, "ET GeoWizard")
            Me.Close()
            Exit Sub
        End If

        If colLayers1.Count = 0 Then
            Dim i789 As MsgBoxResult
            i789 = MsgBox(pub_ETPara.GetETParameter(117), MsgBoxStyle.OkOnly, "ET GeoWizard")
            Me.Close()
            Exit Sub
        End If

        Dim j1 As Integer
        For j1 = 1 To colLayers1.Count
            Me.cmbLay.Items.Add(colLayers1.Item(j1))
        Next j1
        '///////
        Me.FirstPage.HelpText = pub_ETPara.GetETParameter(189)
        ' Both pages share one help text.
        Me.SecondPage.HelpText = Me.FirstPage.HelpText


    End Sub

    '///////////
    Private Sub FORMKEYDOWN(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            App.HelpNative.ShowHelp(Handle.ToInt32, "AnaWizard.chm") '/////for Form
        End If

    End Sub

    Private Sub cmdHelp_Click() Handles WizardControl.HelpClick
        App.HelpNative.ShowHelp(Handle.ToInt32, "AnaWizard.chm")
    End Sub

    Private Sub CancelClick() Handles WizardControl.CancelClick
        Dim Msg As MsgBoxResult
        ' The wizard closes only on Yes; answering No leaves it open with its inputs intact.
        Msg = MsgBox(pub_ETPara.GetETParameter(314), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, pub_ETPara.GetETParameter(315))
        If Msg = MsgBoxResult.No Then
            Exit Sub
        End If
        Me.Close()
    End Sub
    Private Sub WizardControl_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
        ' Finish becomes available only once the second page is reached; the first page gates Next
        ' through SetFinishEnabled.
        If Page Is Me.SecondPage Then Call WizardPage2_Enter()
    End Sub
    Private Sub FinishClick() Handles WizardControl.FinishClick

        Dim mxApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim mxdoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = mxApp.Document
        Dim ActiveDataFrame As ESRI.ArcGIS.Carto.IMap = mxdoc.FocusMap

        Dim inPLayer As String = cmbLay.Text

        '\\\
        Dim shpDirVal As String
        Dim shpDistVal As String

        '//////
        Dim FeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim i00 As Boolean
        Dim testlyr As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim a1 As String
        Dim ipLyr As ESRI.ArcGIS.Geodatabase.IFeatureClass '////to store output layer

        Try
            Dim strWTx As String = Me.Text

            Dim outputName As String = ResultShapeFile.fullName

            ' When replacing an existing class, a target that no longer exists aborts Finish. A
            ' red message is shown and the output box is cleared, and the wizard stays open so
            ' another path can be chosen.
            If ResultShapeFile.classReplace Then
                Dim layerExists As Boolean
                layerExists = App.AppContext.identifyLayerExist(ResultShapeFile.locationPath, ResultShapeFile.baseName, ResultShapeFile.locationCategory)
                If layerExists = False Then
                    WizardControl.labDescription.Text = pub_ETPara.GetETParameter(190) & ResultShapeFile.fullName & pub_ETPara.GetETParameter(191)
                    WizardControl.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            '///////
            '/////assign value to shpDirVal etc

            If Me.OpType0.Checked = True Then
                ' The first checked direction option supplies its Tag as the direction value, and
                ' OpType3 is the fallback when none of the first three is checked. The same Tag is
                ' what the click handlers show in labDirType.
                shpDirVal = Me.OpType0.Tag
            ElseIf Me.OpType1.Checked = True Then
                shpDirVal = Me.OpType1.Tag
            ElseIf Me.OpType2.Checked = True Then
                shpDirVal = Me.OpType2.Tag
            Else
                shpDirVal = Me.OpType3.Tag
            End If


            ' Maps the unit option to the keyword passed to the calculation; "ABSOLUTE CARTESIAN"
            ' is used when none of OpUnit0 to OpUnit3 is checked.
            If Me.OpUnit0.Checked = True Then
                shpDistVal = "STANDARD"
            ElseIf Me.OpUnit1.Checked = True Then
                shpDistVal = "GRAD"
            ElseIf Me.OpUnit2.Checked = True Then
                shpDistVal = "RAD"
            ElseIf Me.OpUnit3.Checked = True Then
                shpDistVal = "MILS"
            Else
                shpDistVal = "ABSOLUTE CARTESIAN"
            End If

            ' The field names are passed as the combos' display text, so they must match names
            ' listed by fillAttributeCombo.
            Dim cmbDirText As String = Me.cmbDir.Text
            Dim cmbDistText As String = Me.cmbDist.Text
            '/////////////////////do the analysis part ////////////////////////////
            Dim sRes As String

            sRes = String.Empty

            Dim frmResShow As New App.ResultLogoForm

            frmResShow.Text = strWTx

            ipLyr = Nothing
            ' The layer is looked up again by its displayed name; the wizard keeps no reference to
            ' it between pages.
            FeatureLayer = App.LayerLookup.getFeatureLayer(inPLayer)
            testlyr = FeatureLayer.FeatureClass()
            ' When this returns False, the text left in sRes is shown as the reason and the wizard
            ' closes without creating anything.
            i00 = App.KeyTable.GetFieldsAvailableDesPoint(testlyr, sRes, Nothing)
            If i00 = False Then
                frmResShow.ResultLabel.Text = sRes
                Dim mleft As Integer
                Dim mtop As Integer
                frmResShow.StartPosition = FormStartPosition.Manual
                ' On this early exit the result form is placed 20 pixels up and left of the
                ' wizard, for example at (80, 180) for a wizard at (100, 200).
                mleft = Me.Left - 20
                mtop = Me.Top - 20
                frmResShow.Left = mleft
                frmResShow.Top = mtop
                frmResShow.Owner = Me.Owner
                Dim i98 As System.Windows.Forms.DialogResult = frmResShow.ShowDialog
                frmResShow.Dispose()
                '///////////////////////////////
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            a1 = "Process Up to "
            App.DialogHelper.printstring(a1, strWTx, True)
            ' The feature count is passed through LimitObjectCount with 100 before
            ' goodVectorObjects decides. A False result cancels the run, reports it through
            ' printstring and closes the wizard without showing the result dialog.
            If App.KeyTable.goodVectorObjects(App.KeyTable.LimitObjectCount(100, testlyr.FeatureCount(Nothing))) = False Then
                i00 = App.NativeMethods.clearLayerFile(strWTx)
                a1 = "Operation Cancelled for too large input dataset"
                App.DialogHelper.printstring(a1, strWTx, True)
                a1 = ""
                App.DialogHelper.printstring(a1, "", False)
                '///////////////////////////////
                frmResShow.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            ' Nothing here signals failure; a non-null class is the only path that loads output
            ' into the map.
            ipLyr = App.FeatureClassBuilder2.calcu4points2LinesDirDist(testlyr, outputName, cmbDistText, cmbDirText, shpDirVal, shpDistVal)


            If Not ipLyr Is Nothing Then

                ' The new class is added to the map that had focus when Finish was clicked.
                App.LayerLookup.LoadLayer2(ipLyr, ActiveDataFrame)
                frmResShow.ResultLabel.Text = "Process Completed"

                a1 = ""
                ' The two empty printstring calls repeat the sequence used on the cancel path, on
                ' both the success and the failure branch.
                App.DialogHelper.printstring(a1, strWTx, True)
                a1 = ""
                App.DialogHelper.printstring(a1, "", False)
            Else

                ' Falls back to a generic label when no message was left in sRes.
                If sRes = String.Empty Then
                    frmResShow.ResultLabel.Text = "Process Error"
                Else
                    frmResShow.ResultLabel.Text = sRes
                End If

                a1 = ""
                App.DialogHelper.printstring(a1, strWTx, True)
                a1 = ""
                App.DialogHelper.printstring(a1, "", False)

            End If
            '///////////////////////////////
            frmResShow.StartPosition = FormStartPosition.Manual
            ' Unlike the early-exit case, the final result form opens exactly at the wizard's
            ' position.
            frmResShow.Left = Me.Left
            frmResShow.Top = Me.Top
            frmResShow.Owner = Me.Owner
            Dim i97 As System.Windows.Forms.DialogResult = frmResShow.ShowDialog
            frmResShow.Dispose()
            '///////////////////////////////
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On any exception the status text is reset and the message is shown, but Close is not
            ' reached, so the wizard stays open.
            App.DialogHelper.printstring("", "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub


    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim FeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim FeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSp1 As ESRI.ArcGIS.Geometry.ISpatialReference2

        ' Resolves the layer by its combo text, so the entries in cmbLay must be names that
        ' getFeatureLayer accepts.
        FeatureLayer = App.LayerLookup.getFeatureLayer(cmbLay.Text)
        FeatureClass = FeatureLayer.FeatureClass()

        pDataset = FeatureClass
        pSp1 = pDataset.SpatialReference
        '///////////////
        fillAttributeCombo(cmbLay.Text)


        '///////////////
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labS2.Visible = True
        Me.labS3.Visible = True
        Me.cmbDir.Visible = True
        Me.cmbDist.Visible = True

        ' fillAttributeCombo has just cleared both field combos, leaving no selection, so this
        ' call disables Next until new fields are picked.
        SetFinishEnabled()
        '////
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output path can be chosen only after an input layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim Msg As MsgBoxResult
            Msg = MsgBox(pub_ETPara.GetETParameter(336), MsgBoxStyle.OkOnly, pub_ETPara.GetETParameter(192))
            Exit Sub
        End If

        Dim LName As String
        LName = pub_ETPara.GetETParameter(193)
        ' If getLayerSavePath returns False, the output box is emptied, and SetFinishEnabled then
        ' keeps Next disabled.
        If App.AppContext.getLayerSavePath(LName, ResultShapeFile, Me) Then
            txtResult.Text = ResultShapeFile.fullName
        Else
            txtResult.Text = String.Empty
        End If


        SetFinishEnabled()


    End Sub

    ''' <summary>
    ''' Despite its name, this toggles Next on the current page. Checks run in order: input layer,
    ''' output path, direction field, distance field; the first one missing disables Next and
    ''' returns.
    ''' </summary>
    Private Sub SetFinishEnabled()

        If cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If Me.txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.cmbDir.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.cmbDist.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        WizardControl.CurrentPage.NextEnabled = True

    End Sub

    Private Sub WizardPage2_Enter()
        ' Finish is switched on unconditionally here, because the first page already required all
        ' inputs before Next was allowed.
        WizardControl.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub opType3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpType3.Click
        ' Shows the Tag of the clicked option, the same value FinishClick later reads as the
        ' direction.
        labDirType.Text = Me.OpType3.Tag.ToString
    End Sub

    Private Sub opType1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpType1.Click
        labDirType.Text = Me.OpType1.Tag.ToString
    End Sub

    Private Sub opType2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpType2.Click
        labDirType.Text = Me.OpType2.Tag.ToString
    End Sub

    Private Sub opType0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpType0.Click
        labDirType.Text = Me.OpType0.Tag.ToString
    End Sub

    Private Sub txtReplaceFC_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim TI As TextBox = CType(sender, TextBox)
        Dim KeyChar As Char = e.KeyChar
        ' Handled takes IsValidChar's result, so a True return suppresses the typed character.
        e.Handled = App.NativeMethods.IsValidChar(TI, KeyChar)
    End Sub
    '/////
    Private Sub fillAttributeCombo(ByVal layerName As String)
        Dim pFeatureLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim i, m As Integer
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        pFeatureLayer1 = App.LayerLookup.getFeatureLayer(layerName)
        pFields = pFeatureLayer1.FeatureClass.Fields


        ' Both combos are rebuilt from scratch for each layer choice, so fields from a previous
        ' layer never remain.
        cmbDir.Items.Clear()
        cmbDist.Items.Clear()


        ' In the esriFieldType enumeration, the types below esriFieldTypeDate are the numeric and
        ' string types, and these go into both combos. The object ID field is offered only for
        ' direction, and every other type is skipped.
        For i = 0 To pFields.FieldCount - 1
            pField = pFields.Field(i)
            If pField.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate Then
                m = cmbDir.Items.Add(pField.Name)
                m = cmbDist.Items.Add(pField.Name)
            ElseIf pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
                m = cmbDir.Items.Add(pField.Name)
            End If
        Next i
    End Sub
    Private Sub cmbDir_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDir.SelectedIndexChanged
        ' Any change to either field combo re-evaluates whether Next may be enabled.
        SetFinishEnabled()
    End Sub

    Private Sub cmbDist_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDist.SelectedIndexChanged
        SetFinishEnabled()
    End Sub
End Class
End Namespace
