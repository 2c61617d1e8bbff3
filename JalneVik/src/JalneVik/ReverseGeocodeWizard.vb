' Runs a three-page ArcMap wizard that takes a point layer, a second feature layer, an output
' location, a search tolerance, an address format and extra fields, then builds a reverse-geocoded
' feature class and adds it to the focus map. Changes to the combos, radio buttons and list call
' the page validators, which are the only code that turns Next and Finish on or off. The layer
' page needs both layers and an output path. The options page needs a non-zero tolerance and the
' fields for the chosen format. xWorkSpace is filled when the output is picked and read again on
' Finish, so the output must be chosen before the wizard can finish.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik

Public Class ReverseGeocodeWizard

    ''' <summary>
    ''' Filled by AppContext.FindFileO in cmdResultShape_Click and read in MainWizard_FinishClick
    ''' for the output path, the replace flag and the target's location, base name and category.
    ''' </summary>
    Private xWorkSpace As AppContext.DatasetNameInfo

    Public Sub New()
        ' Lets pending window messages be processed before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim xLayers As New Collection
        Dim sLayerType As String = ResourceLoader.GetString(16459)
        ' The first layer type read from resources fills cmbLay. A Nothing result and an empty
        ' collection both lead to the same message and close the wizard.
        xLayers = LayerLookup.GetLayersByType(sLayerType)
        If xLayers Is Nothing Then
            Dim xMsg As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
        ElseIf xLayers.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
        Else
            ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
            For i = 1 To xLayers.Count
                cmbLay.Items.Add(xLayers(i))
            Next
            ' A second layer type fills cmbLay1. Exit Sub after Close skips the help-text setup,
            ' because the wizard is already going away.
            sLayerType = ResourceLoader.GetString(9338)
            xLayers = LayerLookup.GetLayersByType(sLayerType)
            If xLayers Is Nothing Then
                MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
                Me.Close()
                Exit Sub
            End If
            If xLayers.Count = 0 Then
                Dim xMsg As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
                Me.Close()
                Exit Sub
            End If
            For i = 1 To xLayers.Count
                cmbLay1.Items.Add(xLayers(i))
            Next
            ' All three pages share one help text. The validators copy it back into labDescription
            ' once a page's inputs are complete, which also clears any earlier red warning.
            LayerPage.HelpText = ResourceLoader.GetString(271537)
            OptionsPage.HelpText = LayerPage.HelpText
            FieldsPage.HelpText = LayerPage.HelpText
        End If
    End Sub

    Private Sub ReverseGeocodeWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only F1 falls through to the help call; every other key returns at once.
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
            Case Else
                Exit Sub
        End Select
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(271107))
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(271107))
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Closes only on Yes; No leaves the wizard open on its current page.
        Dim xMsg As MsgBoxResult = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ResourceLoader.GetString(203440))
        If xMsg = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal prevPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Validates the page being left. The layer page needs no check here because
        ' MainWizard_Validating already controls its Next button.
        If prevPage Is OptionsPage Then
            OptionsPage_Validating()
        ElseIf prevPage Is FieldsPage Then
            FieldsPage_Validating()
        End If
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = AppContext.MxApplication
        Dim pMxdoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxdoc.FocusMap

        Dim xSearchTolerance As Double
        Dim xAddresFields As Dictionary(Of String, String)
        Dim sMatchOption As String
        Try
            Dim xFormText As String = Me.Text
            Dim sLayer As String = cmbLay.Text
            Dim sLayer1 As String = cmbLay1.Text
            Dim sFilePath As String = xWorkSpace.fullName
            ' When the output is marked for replacement but AppContext reports that the class does
            ' not exist, a red message is shown and txtResult is cleared. The run stops and the
            ' wizard stays open.
            If xWorkSpace.classReplace Then
                If AppContext.IsGeoDatabaseClassExist(xWorkSpace.locationPath, xWorkSpace.baseName, xWorkSpace.locationCategory) = False Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) + xWorkSpace.fullName + ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            'Parsing all parameters provided
            xSearchTolerance = Convert.ToDouble(ToleranceBox.Text)
            xAddresFields = New Dictionary(Of String, String)
            ' The option sets the match name and its keyed fields. One gives "None" with no
            ' fields. Two gives two entries (PackedAddress, State). Any other choice gives four
            ' entries (SingleField, Zone, Street, State), all taken from the visible combos.
            If OptionTypeOne.Checked Then
                sMatchOption = "None"
            ElseIf OptionTypeTwo.Checked Then
                sMatchOption = "Packed Address"
                xAddresFields.Add("PackedAddress", FirstFieldCombo.Text)
                xAddresFields.Add("State", SecondFieldCombo.Text)
            Else
                sMatchOption = "Single Field"
                xAddresFields.Add("SingleField", FirstFieldCombo.Text)
                xAddresFields.Add("Zone", SecondFieldCombo.Text)
                xAddresFields.Add("Street", ThirdFieldCombo.Text)
                xAddresFields.Add("State", FourthFieldCombo.Text)
            End If

            ' Each selected extra field maps to the same resource value. Dictionary.Add throws on
            ' a repeated key, which would end in the Catch block.
            Dim xSeletedField As New Dictionary(Of String, String)
            For i As Integer = 0 To (RestFieldsList.SelectedItems.Count - 1)
                xSeletedField.Add(RestFieldsList.SelectedItems(i).ToString, ResourceLoader.GetString(92437))
            Next
            Dim sErrorMessage As String = String.Empty
            Dim frm As New ResultLogoForm
            frm.Text = xFormText
            Dim pTargetFClass As IFeatureClass = Nothing
            ' The layers are found again by their combo text. If a lookup returned Nothing,
            ' reading FeatureClass would throw and the Catch block would report it.
            Dim pFeatureLayer As IFeatureLayer = LayerLookup.GetLayerByName(sLayer)
            Dim pSourceFClass As IFeatureClass = pFeatureLayer.FeatureClass
            Dim pFeatureLayer1 As IFeatureLayer = LayerLookup.GetLayerByName(sLayer1)
            Dim pLocatorFClass As IFeatureClass = pFeatureLayer1.FeatureClass

            ' On a failed layer check, sErrorMessage is shown in a result form placed 20 pixels up
            ' and left of the wizard. The wizard then closes without building any output.
            If KeyTable.CheckGeocodeLayers(pSourceFClass, sErrorMessage, pLocatorFClass) = False Then
                frm.ResultLabel.Text = sErrorMessage
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Me.Owner
                frm.ShowDialog()
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim sConfigKeyword As String = "ETWorkspaceTemp"
            ' This config value is written before the size check, so it is recorded even when the
            ' run is stopped below.
            DialogHelper.SetConfigValue(sConfigKeyword, xFormText, True)

            ' Both feature counts go through CheckFeatureLimit with 100 and then IsWithinLimit.
            ' Because Or does not short-circuit, both FeatureCount calls always run. If either
            ' layer fails, config values are written and the wizard closes without showing the
            ' result form.
            If Not KeyTable.IsWithinLimit(KeyTable.CheckFeatureLimit(100, pSourceFClass.FeatureCount(Nothing))) Or Not KeyTable.IsWithinLimit(KeyTable.CheckFeatureLimit(100, pLocatorFClass.FeatureCount(Nothing))) Then
                Dim xSuccess As Boolean = NativeMethods.IsMxApplication(xFormText)
                sConfigKeyword = "ETGeoWizard_Task"
                DialogHelper.SetConfigValue(sConfigKeyword, xFormText, True)
                DialogHelper.SetConfigValue("ETGeoWizard_Subtask", "", False)
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            ' A Nothing result is the only failure signal from the builder. On success the new
            ' class is added to the focus map taken at the start of this method.
            pTargetFClass = OutputBuilder.ReverseGeocodeWin(pSourceFClass, pLocatorFClass, sFilePath, xSearchTolerance, xAddresFields, xSeletedField, sMatchOption)
            If pTargetFClass IsNot Nothing Then
                LayerLookup.AddFClassToDisplay(pTargetFClass, pMap)
                frm.ResultLabel.Text = ResourceLoader.GetString(137087)
                sConfigKeyword = "ETGeoWizard_Task"
                Dim bSuccess As Boolean = DialogHelper.SetConfigValue(sConfigKeyword, xFormText, True)
                sConfigKeyword = "ETGeoWizard_Subtask"
                bSuccess = DialogHelper.SetConfigValue(sConfigKeyword, "", False)
            Else
                ' Nothing after CheckGeocodeLayers writes sErrorMessage, so a builder failure
                ' shows the generic resource message unless the check left text behind.
                If sErrorMessage = String.Empty Then
                    frm.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    frm.ResultLabel.Text = sErrorMessage
                End If
                ' On failure the task key comes from resources, while success uses the literal
                ' key. Both branches then clear the subtask value.
                sConfigKeyword = ResourceLoader.GetString(54021)
                Dim bSuccess As Boolean = DialogHelper.SetConfigValue(sConfigKeyword, xFormText, True)
                sConfigKeyword = "ETGeoWizard_Subtask"
                bSuccess = DialogHelper.SetConfigValue(sConfigKeyword, "", False)
            End If
            ' The result form opens modally at the wizard's position and owned by the wizard's
            ' owner. The wizard closes only after the result form is dismissed.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Me.Owner
            Dim xRes As DialogResult = frm.ShowDialog()
            frm.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Any exception clears the subtask value and shows the message. The wizard stays open,
            ' so the user can correct the input and press Finish again.
            DialogHelper.SetConfigValue("ETGeoWizard_Subtask", "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The second layer and output controls stay hidden until a first layer is chosen.
        labS1.Visible = True
        cmbLay1.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        MainWizard_Validating()
    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        ' A new second layer refills the four address combos from its fields. It also rebuilds the
        ' extra-field list, which depends on both layers.
        CreateFields(cmbLay1.Text)
        CreateRestFields()
        MainWizard_Validating()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a first layer.
        If cmbLay.SelectedIndex < 0 Then
            Dim resp2 As MsgBoxResult = MsgBox(ResourceLoader.GetString(205145), vbOKOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim sTitle As String = ResourceLoader.GetString(203880)
        ' txtResult changes only when FindFileO returns True. A cancelled pick keeps the earlier
        ' path and the earlier xWorkSpace contents.
        If AppContext.FindFileO(sTitle, xWorkSpace, Me) Then
            txtResult.Text = xWorkSpace.fullName
        End If
        MainWizard_Validating()
    End Sub

    Private Sub MainWizard_Validating()
        ' Next on the current page is on only when both layers are selected and an output path is
        ' shown. The checks run in order and the first missing input disables it.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbLay1.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub ToleranceBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceBox.KeyPress
        Dim textBox As TextBox = CType(sender, TextBox)
        ' JustDec decides whether the keystroke is accepted. Setting Handled to True drops the
        ' character before it reaches the box.
        e.Handled = NativeMethods.JustDec(textBox, e.KeyChar, False)
    End Sub

    Private Sub ToleranceBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToleranceBox.TextChanged
        OptionsPage_Validating()
    End Sub

    Private Sub OptionType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionTypeOne.Click, OptionTypeThree.Click, OptionTypeTwo.Click
        ' Each format shows as many label and combo pairs as it needs: none, two or four. Every
        ' branch clears all four combos, so switching format discards earlier field choices before
        ' CreateFields refills the lists.
        If sender Is OptionTypeOne Then
            FirstFieldLabel.Visible = False
            SecondFieldLabel.Visible = False
            ThirdFieldLabel.Visible = False
            FourthFieldLabel.Visible = False
            FirstFieldCombo.Visible = False
            SecondFieldCombo.Visible = False
            ThirdFieldCombo.Visible = False
            FourthFieldCombo.Visible = False
            FirstFieldCombo.Items.Clear()
            SecondFieldCombo.Items.Clear()
            ThirdFieldCombo.Items.Clear()
            FourthFieldCombo.Items.Clear()
        ElseIf sender Is OptionTypeTwo Then
            FirstFieldLabel.Text = ResourceLoader.GetString(271144)
            SecondFieldLabel.Text = ResourceLoader.GetString(271165)
            FirstFieldLabel.Visible = True
            SecondFieldLabel.Visible = True
            ThirdFieldLabel.Visible = False
            FourthFieldLabel.Visible = False
            FirstFieldCombo.Visible = True
            SecondFieldCombo.Visible = True
            ThirdFieldCombo.Visible = False
            FourthFieldCombo.Visible = False
            FirstFieldCombo.Items.Clear()
            SecondFieldCombo.Items.Clear()
            ThirdFieldCombo.Items.Clear()
            FourthFieldCombo.Items.Clear()
        ElseIf sender Is OptionTypeThree Then
            FirstFieldLabel.Text = ResourceLoader.GetString(271182)
            SecondFieldLabel.Text = ResourceLoader.GetString(271213)
            ThirdFieldLabel.Text = ResourceLoader.GetString(271240)
            FourthFieldLabel.Text = ResourceLoader.GetString(271273)
            FirstFieldLabel.Visible = True
            SecondFieldLabel.Visible = True
            ThirdFieldLabel.Visible = True
            FourthFieldLabel.Visible = True
            FirstFieldCombo.Visible = True
            SecondFieldCombo.Visible = True
            ThirdFieldCombo.Visible = True
            FourthFieldCombo.Visible = True
            FirstFieldCombo.Items.Clear()
            SecondFieldCombo.Items.Clear()
            ThirdFieldCombo.Items.Clear()
            FourthFieldCombo.Items.Clear()
        End If
        ' The combos are refilled from the second layer. With no second layer selected,
        ' cmbLay1.Text is empty and the lookup is given an empty name.
        CreateFields(cmbLay1.Text)
        OptionsPage_Validating()
    End Sub

    Private Sub FieldCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstFieldCombo.SelectedIndexChanged, FourthFieldCombo.SelectedIndexChanged, ThirdFieldCombo.SelectedIndexChanged, SecondFieldCombo.SelectedIndexChanged
        ' A new address field choice removes that field from the extra-field list and rechecks the
        ' options page.
        CreateRestFields()
        OptionsPage_Validating()
    End Sub

    Private Sub OptionsPage_Validating()
        'Search Tolerance
        If ToleranceBox.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        ' A zero tolerance, or text that does not read as a Double, keeps Next disabled.
        Dim dTolerance As Double
        ' For example, "0.5" passes. "0", "0.0" and text that fails to parse keep Next off.
        ' Parsing uses the current culture.
        If Not Double.TryParse(ToleranceBox.Text, dTolerance) OrElse dTolerance = 0.0# Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        'Input address format
        If (OptionTypeOne.Checked = True) Then
            'No Match
        ElseIf (OptionTypeTwo.Checked = True) Then
            'Packed Address
            If FirstFieldCombo.Text = String.Empty Or SecondFieldCombo.Text = String.Empty Then
                ' Or evaluates every test. Any empty combo among those shown for the format keeps
                ' Next off; option one needs no fields.
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        ElseIf (OptionTypeThree.Checked = True) Then
            'Single Field
            If FirstFieldCombo.Text = String.Empty Or SecondFieldCombo.Text = String.Empty Or ThirdFieldCombo.Text = String.Empty Or FourthFieldCombo.Text = String.Empty Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If

        'Label description
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub RestFieldsList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestFieldsList.SelectedIndexChanged
        FieldsPage_Validating()
    End Sub

    Private Sub FieldsPage_Validating()
        ' Finish stays off until a second layer is chosen. Past that check it is always enabled,
        ' even when the red warning below is shown.
        If cmbLay1.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Dim xSelField As New List(Of String)
        ' The selected extra fields are checked against the first layer's fields, and any name
        ' that also exists there is gathered for a warning.
        Dim pFLayer As IFeatureLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        Dim pFields As IFields = pFLayer.FeatureClass.Fields
        For i As Integer = 0 To (RestFieldsList.SelectedItems.Count - 1)
            Dim xField As String = RestFieldsList.SelectedItems(i).ToString
            For j As Integer = 0 To (pFields.FieldCount - 1)
                ' UCase makes the match case-insensitive, so "Name" in the list matches a "NAME"
                ' field in the first layer.
                If UCase(pFields.Field(j).Name) = UCase(xField) Then
                    xSelField.Add(xField)
                End If
            Next
        Next
        If xSelField.Count > 0 Then
            Dim sArray As String() = xSelField.ToArray
            ' For example, the matches "Name" and "City" give "Name;City". The plural message is
            ' used for more than one match.
            Dim sField As String = Join(sArray, ";")
            If xSelField.Count = 1 Then
                MainWizard.labDescription.Text = ResourceLoader.GetString(271302) + sField + ResourceLoader.GetString(271383)
            Else
                MainWizard.labDescription.Text = ResourceLoader.GetString(271454) + sField + ResourceLoader.GetString(271383)
            End If
            MainWizard.labDescription.ForeColor = Color.Red
        Else
            'Label description
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        End If

        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub CreateFields(ByVal sLayer As String)
        ' Fields of type blob, geometry, object ID and date are skipped. Every other field is
        ' added, in table order, to all four combos, so each combo offers the same names.
        Dim pFLayer As IFeatureLayer = LayerLookup.GetLayerByName(sLayer)
        Dim pFClass As IFeatureClass = pFLayer.FeatureClass
        Dim pFields As IFields = pFClass.Fields
        FirstFieldCombo.Items.Clear()
        SecondFieldCombo.Items.Clear()
        ThirdFieldCombo.Items.Clear()
        FourthFieldCombo.Items.Clear()
        For Ix As Integer = 0 To pFields.FieldCount - 1
            Dim pField As IField = pFields.Field(Ix)
            'Static fields
            If Not ((pField.Type = esriFieldType.esriFieldTypeBlob) Or (pField.Type = esriFieldType.esriFieldTypeGeometry) Or (pField.Type = esriFieldType.esriFieldTypeOID) Or (pField.Type = esriFieldType.esriFieldTypeDate)) Then
                Dim iRes As Integer = FirstFieldCombo.Items.Add(pField.Name)
                SecondFieldCombo.Items.Add(pField.Name)
                iRes = ThirdFieldCombo.Items.Add(pField.Name)
                iRes = FourthFieldCombo.Items.Add(pField.Name)
            End If
        Next Ix
    End Sub

    Private Sub CreateRestFields()
        ' Both layers must be chosen, because the list is built from the second layer and compared
        ' against the first.
        If cmbLay1.SelectedIndex < 0 Or cmbLay.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim sLayer As String = cmbLay.Text
        Dim pFLayer As IFeatureLayer = LayerLookup.GetLayerByName(sLayer)
        If pFLayer Is Nothing Then
            Exit Sub
        End If
        Dim pFClass As IFeatureClass = pFLayer.FeatureClass
        Dim pFields As IFields = pFClass.Fields
        Dim sLayer1 As String = cmbLay1.Text
        Dim pFLayer1 As IFeatureLayer = LayerLookup.GetLayerByName(sLayer1)
        If pFLayer1 Is Nothing Then
            Exit Sub
        End If
        Dim pFClass1 As IFeatureClass = pFLayer1.FeatureClass
        Dim pFields1 As IFields = pFClass1.Fields
        ' Each rebuild clears the list, which also drops any selection the user had made.
        RestFieldsList.Items.Clear()
        For Ix As Integer = 0 To (pFields1.FieldCount - 1)
            Dim pField1 As IField = pFields1.Field(Ix)
            If Not ((pField1.Type = esriFieldType.esriFieldTypeBlob) Or (pField1.Type = esriFieldType.esriFieldTypeGeometry) Or (pField1.Type = esriFieldType.esriFieldTypeOID) Or (pField1.Type = esriFieldType.esriFieldTypeDate)) Then
                ' A field already chosen in any address combo is left out. This comparison is
                ' case-sensitive, unlike the one in FieldsPage_Validating.
                Dim bIsNameOK As Boolean = FirstFieldCombo.Text <> pField1.Name And SecondFieldCombo.Text <> pField1.Name And ThirdFieldCombo.Text <> pField1.Name And FourthFieldCombo.Text <> pField1.Name
                If bIsNameOK Then
                    ' A field not found in the first layer is always listed. One that exists there
                    ' is listed only when both types match, so a String ZIP against an Integer ZIP
                    ' is left out.
                    Dim iFieldIndex As Integer = pFClass.FindField(pField1.Name)
                    If iFieldIndex = -1 Then
                        Dim i As Integer = RestFieldsList.Items.Add(pField1.Name)
                    Else
                        Dim pField As IField = pFields.Field(iFieldIndex)
                        If pField.Type = pField1.Type Then
                            Dim i As Integer = RestFieldsList.Items.Add(pField1.Name)
                        End If
                    End If
                End If
            End If
        Next Ix
    End Sub
End Class
End Namespace
'We add adresses from addresslocator selected field available in the selected table
