' Builds a pie-shaped output feature class from a point layer through a two-page wizard and adds
' it to the focus map. The constructor lists the map's point layers. Choosing one fills the
' direction, distance and angle field lists, and the save-as dialog stores the output target in
' pFullName. CheckInputCtx keeps Next disabled until every input is chosen, and reaching the
' direction page enables Finish. On Finish the radio choices are turned into strings, the layer
' passes the key-table checks, and FeatureClassBuilder2.CreatePie builds the result, which is
' reported in a result form before the wizard closes.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports JalneVik.cGlobals

Namespace JalneVik

Public Class Points2PiesWizard
    ''' <summary>
    ''' Output target filled by the save-as dialog in cmdResultShape_Click and read in
    ''' MainWizard_FinishClick for the output name and the replace check.
    ''' </summary>
    Private pFullName As App.AppContext.DatasetNameInfo
    Private pInputName As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Geometry filter passed to FillCollectionWithLayers, so only point layers reach
    ''' LayerComboBox.
    ''' </summary>
    Private Const enumPointLayers As esriGeometryType = esriGeometryType.esriGeometryPoint

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        Dim i As Integer
        Dim arrLayers As New Collection
        ' A Nothing result and an empty collection both show the same message and close the form
        ' before the combo box is filled.
        arrLayers = App.LayerLookup.FillCollectionWithLayers(enumPointLayers)
        If arrLayers Is Nothing Then
            Dim vbAns As MsgBoxResult = MsgBox(TorsaTec.Resources.Strings.str77, MsgBoxStyle.OkOnly, TorsaTec.Resources.Strings.str74)
            Me.Close()
            Exit Sub
        End If
        If arrLayers.Count = 0 Then
            MsgBox(TorsaTec.Resources.Strings.str77, MsgBoxStyle.OkOnly, TorsaTec.Resources.Strings.str74)
            Me.Close()
            Exit Sub
        End If

        ' Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To arrLayers.Count
            LayerComboBox.Items.Add(arrLayers.Item(i))
        Next i

        ' Both pages share the layer page's help text.
        LayerPage.HelpText = TorsaTec.Resources.Strings.str13
        DirectionPage.HelpText = LayerPage.HelpText

    End Sub
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub Points2PiesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                App.HelpNative.ShowHelp(Me.Handle.ToInt32, TorsaTec.Resources.Strings.str68)
        End Select
    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, TorsaTec.Resources.Strings.str68)
    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancel closes only after a Yes answer. A No answer leaves the wizard open with its
        ' inputs intact.
        Dim vbAns As MsgBoxResult = MsgBox(TorsaTec.Resources.Strings.str71, MsgBoxStyle.YesNo + MsgBoxStyle.Question, TorsaTec.Resources.Strings.str72)
        If vbAns = vbYes Then
            Me.Close()
        End If
    End Sub
    Private Sub MainWizard_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is enabled only when the wizard moves onto the direction page, so it cannot be
        ' pressed from the layer page.
        If NewPage Is DirectionPage Then
            EnableDirOptions()
        End If
    End Sub
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication
        pApp = App.AppContext.MxApplication
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim strLayerName As String = LayerComboBox.Text
        Dim frmInLineResults As App.ResultLogoForm
        Dim pFCx As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pLayer As IFeatureLayer
        Dim pResultFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pDoIt As Boolean

        ' The finish has three outcomes: the replace or description check stops early, the
        ' record-count check closes without building, or CreatePie runs and its result is
        ' reported. Any exception is logged and shown, and the wizard stays open.
        Try
            Dim SaveInTable As String
            SaveInTable = Me.Text
            Dim strOutputName As String
            strOutputName = pFullName.fullName

            ' When classReplace is set and CheckExistence returns False, the wizard stays open
            ' with a red message and a cleared output box, and nothing is built.
            If pFullName.classReplace Then
                If App.AppContext.CheckExistence(pFullName.locationPath, pFullName.baseName, pFullName.locationCategory) = False Then
                    MainWizard.labDescription.Text = TorsaTec.Resources.Strings.str65 + pFullName.fullName + TorsaTec.Resources.Strings.str666
                    MainWizard.labDescription.ForeColor = Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim strDirType As String
            ' Radio 0 maps to "No" and radios 1 and 2 map to fixed labels. Any other state,
            ' including none checked, falls through to the third label.
            If DirectionTypeRadio0.Checked Then
                strDirType = "No"
            ElseIf DirectionTypeRadio1.Checked Then
                strDirType = " (60 / Media)"
            ElseIf DirectionTypeRadio2.Checked Then
                strDirType = " (75 / Media)"
            Else
                strDirType = " (90 / Menos)"
            End If

            Dim strUnits As String
            ' If none of radios 0 to 3 is checked, the unit falls back to "m2".
            If UnitRadio0.Checked Then
                strUnits = "m"
            ElseIf UnitRadio1.Checked Then
                strUnits = "ha"
            ElseIf UnitRadio2.Checked Then
                strUnits = "km2"
            ElseIf UnitRadio3.Checked Then
                strUnits = "cm2"
            Else
                strUnits = "m2"
            End If

            Dim strFCdir As String
            strFCdir = cmbDir.Text

            Dim strFCdist As String
            strFCdist = cmbDist.Text

            Dim strFCang As String
            strFCang = AngleComboBox.Text

            Dim strResult As String
            strResult = String.Empty

            frmInLineResults = New App.ResultLogoForm
            frmInLineResults.Text = SaveInTable

            pResultFC = Nothing
            pLayer = App.LayerLookup.GetLayerByName(strLayerName)
            pFCx = pLayer.FeatureClass
            ' strResult can be filled by CheckDescription. If the check fails, that text is shown
            ' in the result form, offset 20 pixels up and left of the wizard, and the wizard then
            ' closes.
            pDoIt = App.KeyTable.CheckDescription(pFCx, strResult, Nothing)
            If pDoIt = False Then
                frmInLineResults.ResultLabel.Text = strResult
                frmInLineResults.StartPosition = FormStartPosition.Manual
                frmInLineResults.Left = Me.Left - 20
                frmInLineResults.Top = Me.Top - 20
                frmInLineResults.Owner = Me.Owner
                Dim vbAns2 As Windows.Forms.DialogResult = frmInLineResults.ShowDialog()
                frmInLineResults.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim strMsg As String

            strMsg = TorsaTec.Resources.Strings.Msg_StartProcess
            pDoIt = App.DialogHelper.LogMessage(strMsg, SaveInTable, True)

            Dim pBoolMsg As Boolean
            ' *** CONDICIONES INICIALES *** '
            If Not App.KeyTable.IsAllowed(App.KeyTable.CheckTableRecCount(100, pFCx.FeatureCount(Nothing))) Then
                pBoolMsg = App.NativeMethods.MensajeOK(SaveInTable)
                strMsg = TorsaTec.Resources.Strings.lblProcessFine2
                pDoIt = App.DialogHelper.LogMessage(strMsg, SaveInTable, True)
                strMsg = TorsaTec.Resources.Strings.Msg_Description
                App.DialogHelper.LogMessage(strMsg, "", False)
                frmInLineResults.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' *** PROCESO PRINCIPAL *** '
            pResultFC = App.FeatureClassBuilder2.CreatePie(pFCx, strOutputName, strFCdist, strFCdir, strFCang, strDirType, strUnits)

            ' *** POST PROCESO *** '
            If Not pResultFC Is Nothing Then

                ' Only a non-Nothing result is added to the focus map taken at the top of this
                ' method.
                App.LayerLookup.AddFeatureClassToMap(pResultFC, pMap)

                frmInLineResults.ResultLabel.Text = TorsaTec.Resources.Strings.lblProcessFine2

                strMsg = TorsaTec.Resources.Strings.lblProcessFine2
                pDoIt = App.DialogHelper.LogMessage(strMsg, SaveInTable, True)

                strMsg = TorsaTec.Resources.Strings.Msg_Description
                App.DialogHelper.LogMessage(strMsg, "", False)

            Else

                ' On failure, any text left in strResult is preferred over the generic failure
                ' label.
                If strResult = String.Empty Then
                    frmInLineResults.ResultLabel.Text = TorsaTec.Resources.Strings.lblProcessFine3
                Else
                    frmInLineResults.ResultLabel.Text = strResult
                End If

                strMsg = TorsaTec.Resources.Strings.lblProcessFine3
                pDoIt = App.DialogHelper.LogMessage(strMsg, SaveInTable, True)

                strMsg = TorsaTec.Resources.Strings.Msg_Description
                App.DialogHelper.LogMessage(strMsg, "", False)

            End If
            ' Both the success and failure paths show the result form at the wizard's own position
            ' and close the wizard after it is dismissed.
            frmInLineResults.StartPosition = FormStartPosition.Manual
            frmInLineResults.Left = Me.Left
            frmInLineResults.Top = Me.Top
            frmInLineResults.Owner = Me.Owner
            Dim vbAns3 As Windows.Forms.DialogResult = frmInLineResults.ShowDialog()
            frmInLineResults.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' The exception is logged under the wizard title and then shown in a message box.
            App.DialogHelper.LogMessage(ex.Message, Me.Text, True)
            App.DialogHelper.LogMessage(TorsaTec.Resources.Strings.Msg_Description, "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub
    ''' <summary>
    ''' Each layer change rebuilds the field lists and reveals the step controls, then rechecks the
    ''' Next state because the old field choices were cleared.
    ''' </summary>
    Private Sub LayerComboBox_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference2
        pLayer = App.LayerLookup.GetLayerByName(LayerComboBox.Text)
        pFC = pLayer.FeatureClass
        pDataset = pFC
        pSpatRef = pDataset.SpatialReference

        MontaDatosSegunTipoDeCapa(LayerComboBox.Text)

        Step1Label.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Step2Label.Visible = True
        Step3Label.Visible = True
        Step4Label.Visible = True
        cmbDir.Visible = True
        cmbDist.Visible = True
        AngleComboBox.Visible = True

        CheckInputCtx()


    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim pDefExt As String
        ' The save-as dialog is offered only after a layer is chosen.
        If LayerComboBox.SelectedIndex < 0 Then
            MsgBox(TorsaTec.Resources.Strings.str22, MsgBoxStyle.OkOnly, TorsaTec.Resources.Strings.str9)
            Exit Sub
        End If

        pDefExt = TorsaTec.Resources.Strings.str17

        ' A cancelled or failed dialog clears txtResult, which disables Next through
        ' CheckInputCtx.
        Dim bRes As Boolean = App.AppContext.OpenSaveAsDialog(pDefExt, pFullName, Me)
        If bRes Then
            txtResult.Text = pFullName.fullName

        Else
            txtResult.Text = String.Empty
        End If

        CheckInputCtx()

    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer, an output path and all three fields are set. The first
    ''' missing input found disables it and stops the check. Every selection handler calls this
    ''' method, so the state follows each change.
    ''' </summary>
    Private Sub CheckInputCtx()

        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbDir.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbDist.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If AngleComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True

    End Sub
    Private Sub EnableDirOptions()
        ' Sets FinishEnabled on the page the wizard reports as current when this runs.
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub DirectionTypeRadio0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirectionTypeRadio0.Click
        ' Each direction-type radio shows the text stored in its Tag, so every one of these radios
        ' needs a Tag set or ToString fails on Nothing.
        labDirType.Text = DirectionTypeRadio0.Tag.ToString
    End Sub
    Private Sub DirectionTypeRadio1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirectionTypeRadio1.Click
        labDirType.Text = DirectionTypeRadio1.Tag.ToString
    End Sub
    Private Sub DirectionTypeRadio2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirectionTypeRadio2.Click
        labDirType.Text = DirectionTypeRadio2.Tag.ToString
    End Sub
    Private Sub DirectionTypeRadio3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirectionTypeRadio3.Click
        labDirType.Text = DirectionTypeRadio3.Tag.ToString
    End Sub
    Private Sub NoText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Char
        Dim pTextBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        keyAscii = e.KeyChar
        ' When NoWriteText returns True, the keystroke is marked handled and does not reach the
        ' text box.
        e.Handled = App.NativeMethods.NoWriteText(pTextBox, keyAscii)
    End Sub
    Private Sub MontaDatosSegunTipoDeCapa(ByVal lyrName As String)
        Dim CurFields As IFields
        Dim CurField As IField = Nothing
        Dim pFlayer As IFeatureLayer
        Dim i As Integer

        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        pFlayer = App.LayerLookup.GetLayerByName(lyrName)

        pFClass = pFlayer.FeatureClass
        CurFields = pFClass.Fields

        ' All three lists are cleared first, so fields from a previously chosen layer never
        ' remain.
        cmbDir.Items.Clear()
        cmbDist.Items.Clear()
        AngleComboBox.Items.Clear()

        For i = 0 To CurFields.FieldCount - 1
            CurField = CurFields.Field(i)
            ' The esriFieldType values below String are the numeric types SmallInteger, Integer,
            ' Single and Double. A Double field (3) is added to all three lists, and a String
            ' field (4) only to the direction list. Date, OID, Geometry and later types are
            ' skipped.
            If CurField.Type < esriFieldType.esriFieldTypeString Then
                cmbDir.Items.Add(CurField.Name)
                cmbDist.Items.Add(CurField.Name)
                AngleComboBox.Items.Add(CurField.Name)
            ElseIf CurField.Type = esriFieldType.esriFieldTypeString Then
                cmbDir.Items.Add(CurField.Name)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Each field selection rechecks whether Next can be enabled.
    ''' </summary>
    Private Sub cmbDir_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDir.SelectedIndexChanged
        CheckInputCtx()
    End Sub

    Private Sub cmbDist_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDist.SelectedIndexChanged
        CheckInputCtx()
    End Sub
    Private Sub AngleComboBox_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles AngleComboBox.SelectedIndexChanged
        CheckInputCtx()
    End Sub

End Class
End Namespace
