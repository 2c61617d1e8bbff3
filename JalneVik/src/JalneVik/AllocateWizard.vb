' Collects a facility layer, a customer layer, their field choices, a facility count, a cutoff
' distance and two output names, then runs FacilityAllocator.Allocate and adds the results to the
' focus map. The constructor fills the facility layer list. Picking a facility layer fills its
' field lists and rebuilds the customer layer list. Picking a customer layer fills the customer
' field list. checkNextbtn enables Next and checkNextbtn2 enables Finish. resultTarget and
' resultTarget2 are filled by the two output pickers and are read only when Finish runs.
Option Strict Off
Option Explicit On

Imports App

Namespace JalneVik
Public Class AllocateWizard
  ''' <summary>
  ''' First output, set by cmdResultShape_Click; Finish reads its fullName, classReplace and
  ''' location fields.
  ''' </summary>
  Private resultTarget As AppContext.DatasetNameInfo
  ''' <summary>
  ''' Second output, set by cmdResult2_Click; each picker blanks its box when its name equals the
  ''' other box, so Finish cannot start with two identical outputs.
  ''' </summary>
  Private resultTarget2 As AppContext.DatasetNameInfo

  Public Sub New()
    MyBase.New()
    System.Windows.Forms.Application.DoEvents()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    Dim i As Integer
    Dim layerNames As New Collection
    ' The same GetLayerNames call with the same resource argument rebuilds the customer list in
    ' cmbLay_SelectedIndexChanged, so both lists come from one filter.
    layerNames = LayerLookup.GetLayerNames(ResourceLoader.GetString(16459))
    ' A Nothing result and an empty result both show the same message and close the form; the
    ' constructor exits before the page help texts are set.
    If layerNames Is Nothing Then
      MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
      Me.Close()
      Exit Sub
    End If
    If layerNames.Count = 0 Then
      MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
      Me.Close()
      Exit Sub
    End If
    ' Collection indexes start at 1, so the loop runs from 1 to Count.
    For i = 1 To layerNames.Count
      Me.cmbLay.Items.Add(layerNames.Item(i))
    Next
    Me.WizardPage1.HelpText = ResourceLoader.GetString(204005)
    Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
  End Sub

  ''' <summary>
  ''' F1 opens the same help topic as the wizard's Help button.
  ''' </summary>
  Private Sub KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    Select Case e.KeyCode
      Case Keys.F1
        Call HelpNative.ShowHelp(Me.Handle.ToInt32, "AllocateWizard.htm")
      Case Else
    End Select
  End Sub

  Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
    Call HelpNative.ShowHelp(Me.Handle.ToInt32, "AllocateWizard.htm")
  End Sub

  Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
    ' Only Yes closes the form; No leaves the wizard open with every entry intact.
    Dim resp As MsgBoxResult = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
    If resp = MsgBoxResult.Yes Then
      Me.Close()
    End If
  End Sub

  ''' <summary>
  ''' When the page passed in is WizardPage1, Finish is recomputed so it reflects output names and
  ''' count entered earlier.
  ''' </summary>
  Private Sub Wizard1_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    If newPage Is Me.WizardPage1 Then
      Call checkNextbtn2()
    End If
  End Sub

  Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
    Dim cutOffDistance As Double
    Dim dlg As ResultLogoForm
    Dim featCount, numFac As Integer

    Dim pApp As ESRI.ArcGIS.Framework.IApplication = AppContext.MxApplication
    Dim pFeatCls1 As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFeatLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim pMap As ESRI.ArcGIS.Carto.IMap
    Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
    pMap = pMxDoc.FocusMap
    Dim resultShapeFc As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim msg As String = Me.Text
    Dim strLay1, strField1 As String
    Dim strLay As String = Me.cmbLay.Text
    ' Layers are found again by the combo text, so a renamed or removed layer between selection
    ' and Finish makes FindLayerByName the point of failure.
    pFeatLayer = LayerLookup.FindLayerByName(strLay)
    pFeatCls = pFeatLayer.FeatureClass
    Dim strField As String = Me.cmbFacName.Text
    Dim strFacType As String = Me.cmbFacType.Text
    strLay1 = Me.cmbLay1.Text
    pFeatLayer1 = LayerLookup.FindLayerByName(strLay1)
    pFeatCls1 = pFeatLayer1.FeatureClass
    strField1 = Me.cmbCustName.Text
    Dim errmsg, tabNameTwo, tabNameOne As String
    Dim resultShapeFc2 As ESRI.ArcGIS.Geodatabase.IFeatureClass

    ' Any non-numeric tolerance, blank included, falls back to 1000000000 as the cutoff.
    If IsNumeric(Me._txtTolerance.Text) Then
      cutOffDistance = Convert.ToDouble(Me._txtTolerance.Text)
    Else
      cutOffDistance = 1000000000
    End If
    featCount = pFeatCls.FeatureCount(Nothing)
    ' Fix truncates toward zero, e.g. "12.9" gives 12; checkNextbtn2 already demands a numeric
    ' count, so the featCount fallback applies only if that check is bypassed.
    If IsNumeric(Me._txtNumFac.Text) Then
      numFac = CShort(Fix(Me._txtNumFac.Text))
    Else
      numFac = featCount
    End If

    tabNameOne = resultTarget.fullName
    ' The existing dataset is removed before anything runs. On failure the description turns red
    ' and the box is cleared, so checkNextbtn2 disables Finish until a new name is picked.
    If resultTarget.classReplace Then
      If Not AppContext.RemoveExisting(resultTarget.locationPath, resultTarget.baseName, resultTarget.locationCategory) Then
        Me.Wizard1.labDescription.Text = "OK to replace " & vbCrLf & resultTarget.fullName & ". (WARNING: inside geodatabases, overwriting a feature class is limited to those that are not part of composite relationship. To be safe you should also remove the dataset via ArcCatalog)."
        Me.Wizard1.labDescription.ForeColor = Color.Red
        Me.txtResult.Text = ""
        Call checkNextbtn2()
        Exit Sub
      End If
    End If
    tabNameTwo = resultTarget2.fullName
    ' If removing this second target fails, the first target may already have been removed.
    If resultTarget2.classReplace Then
      If Not AppContext.RemoveExisting(resultTarget2.locationPath, resultTarget2.baseName, resultTarget2.locationCategory) Then
        Me.Wizard1.labDescription.Text = "OK to replace " & vbCrLf & resultTarget2.fullName & ". (WARNING: inside geodatabases, overwriting a feature class is limited to those that are not part of composite relationship. To be safe you should also remove the dataset via ArcCatalog)."
        Me.Wizard1.labDescription.ForeColor = Color.Red
        Me.txtResult2.Text = ""
        Call checkNextbtn2()
        Exit Sub
      End If
    End If

    errmsg = String.Empty
    dlg = New ResultLogoForm
    dlg.Text = msg
    ' ValidateInputs checks both feature classes. On failure errmsg is shown 20 pixels up and left
    ' of the wizard, and the wizard closes without allocating.
    If Not KeyTable.ValidateInputs(pFeatCls, errmsg, pFeatCls1) Then
      dlg.ResultLabel.Text = errmsg
      dlg.StartPosition = FormStartPosition.Manual
      dlg.Left = Me.Left - 20
      dlg.Top = Me.Top - 20
      dlg.Owner = Me.Owner
      dlg.ShowDialog()
      dlg.Dispose()
      Me.Close()
      Me.Finalize()
      Exit Sub
    End If

    ' After this opening tip, each exit path issues a closing tip with an empty title and False.
    Call DialogHelper.ShowTip(ResourceLoader.GetString(155480), msg, True)
    'check rowcount conformance
    If Not KeyTable.TestRowLimits(KeyTable.ScaleCount(100, pFeatCls.FeatureCount(Nothing))) Or Not KeyTable.TestRowLimits(KeyTable.ScaleCount(100, pFeatCls1.FeatureCount(Nothing))) Then
      Call NativeMethods.ReportRowLimit(msg)
      Call DialogHelper.ShowTip(ResourceLoader.GetString(54127), msg, True)
      Call DialogHelper.ShowTip(ResourceLoader.GetString(54036), "", False)
      dlg.Dispose()
      Me.Close()
      Me.Finalize()
      Exit Sub
    End If

    ' Allocate returns only the class written to tabNameOne. The second output is not returned, so
    ' it is found by name below and added to the map only if that lookup succeeds.
    resultShapeFc = FacilityAllocator.Allocate(pFeatCls, pFeatCls1, tabNameOne, tabNameTwo, numFac, strField, strFacType, strField1, cutOffDistance, errmsg)

    If Not resultShapeFc Is Nothing Then
      LayerLookup.AddFeatureClassToMap(resultShapeFc, pMap)
      resultShapeFc2 = FieldHelper.FindFeatureClass(tabNameTwo)
      If Not resultShapeFc2 Is Nothing Then LayerLookup.AddFeatureClassToMap(resultShapeFc2, pMap)
      dlg.ResultLabel.Text = "Used to measure distance between customers"
      Call DialogHelper.ShowTip(ResourceLoader.GetString(54127), msg, True)
      Call DialogHelper.ShowTip(ResourceLoader.GetString(54036), "", False)
    Else
      ' An empty errmsg falls back to a fixed failure text.
      If errmsg = String.Empty Then
        dlg.ResultLabel.Text = "ConvexHullGroups failure."
      Else
        dlg.ResultLabel.Text = errmsg
      End If
      Call DialogHelper.ShowTip(ResourceLoader.GetString(54021), msg, True)
      Call DialogHelper.ShowTip(ResourceLoader.GetString(54036), "", False)
    End If
    ' The result dialog sits exactly over the wizard and is modal, so the wizard closes only after
    ' it is dismissed.
    dlg.StartPosition = FormStartPosition.Manual
    dlg.Left = Me.Left
    dlg.Top = Me.Top
    dlg.Owner = Me.Owner
    dlg.ShowDialog()
    dlg.Dispose()
    Me.Close()
    ' The document and map references are shared with the host and are left for it to manage.
  End Sub

  Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    Dim pFeatLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim iCursor As Integer
    Dim pGeoDt As ESRI.ArcGIS.Geodatabase.IGeoDataset
    Dim pSpaRef As ESRI.ArcGIS.Geometry.ISpatialReference
    Dim vFields As Collection
    Dim pFeatCls1 As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFSel As ESRI.ArcGIS.Carto.IFeatureSelection
    Dim strUnit As String

    pFeatLayer1 = LayerLookup.FindLayerByName(Me.cmbLay.Text)
    pFeatCls1 = pFeatLayer1.FeatureClass
    pGeoDt = DirectCast(pFeatCls1, ESRI.ArcGIS.Geodatabase.IGeoDataset)
    pSpaRef = pGeoDt.SpatialReference
    ' The unit name comes from the facility layer's spatial reference and is shown in _lblUnits.
    strUnit = NativeMethods.GetUnitName(pSpaRef)
    pFSel = pFeatLayer1

    Call Me.fillFacilities(Me.cmbLay.Text, True)

    vFields = New Collection
    ' Clearing cmbLay1 drops any earlier customer choice, so checkNextbtn disables Next until a
    ' customer layer is chosen again.
    Me.cmbLay1.Items.Clear()
    Me.cmbLay1.Text = String.Empty
    vFields = LayerLookup.GetLayerNames(ResourceLoader.GetString(16459))
    For iCursor = 1 To vFields.Count
      ' The facility layer is left out by name, so one layer cannot be both facilities and
      ' customers.
      If Me.cmbLay.Text <> CStr(vFields.Item(iCursor)) Then _
        Me.cmbLay1.Items.Add(vFields.Item(iCursor))
    Next

    Me._lblUnits.Text = strUnit
    Me.labS1.Visible = True
    Me.cmbLay1.Visible = True
    Me.cmbFacName.Visible = True
    Me.cmbFacType.Visible = True
    Me.labF1.Visible = True
    Me.labF3.Visible = True
    Call checkNextbtn()
  End Sub

  Private Sub cmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
    Me.labS2.Visible = True
    Me.txtResult.Visible = True
    Me.cmdResultShape.Visible = True
    Me.labF2.Visible = True
    Me.cmbCustName.Visible = True
    ' False selects the customer branch of fillFacilities, which refills only cmbCustName.
    Me.fillFacilities(Me.cmbLay1.Text, False)
    Call checkNextbtn()
  End Sub

  Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
    ' GetNewOutput returns False when no name is chosen, and the box is then cleared; a name equal
    ' to the second output is also rejected by clearing.
    If AppContext.GetNewOutput(ResourceLoader.GetString(203880), resultTarget, Me) Then
      If resultTarget.fullName = Me.txtResult2.Text Then
        Me.txtResult.Text = String.Empty
      Else
        Me.txtResult.Text = resultTarget.fullName
      End If
    Else
      Me.txtResult.Text = String.Empty
    End If
    Call checkNextbtn2()
  End Sub

  ''' <summary>
  ''' Next needs a selected item in both layer combos; typed text alone does not count.
  ''' </summary>
  Private Sub checkNextbtn()
    If Me.cmbLay.SelectedIndex < 0 Then
      Me.Wizard1.CurrentPage.NextEnabled = False
      Exit Sub
    End If
    If Me.cmbLay1.SelectedIndex < 0 Then
      Me.Wizard1.CurrentPage.NextEnabled = False
      Exit Sub
    End If
    Me.Wizard1.CurrentPage.NextEnabled = True
  End Sub

  ''' <summary>
  ''' Finish needs both output names and a numeric facility count. The tolerance is not checked
  ''' because Finish supplies a fallback for it.
  ''' </summary>
  Private Sub checkNextbtn2()
    If Me.txtResult.Text = String.Empty Then
      Me.Wizard1.CurrentPage.FinishEnabled = False
      Exit Sub
    End If
    If Me.txtResult2.Text = String.Empty Then
      Me.Wizard1.CurrentPage.FinishEnabled = False
      Exit Sub
    End If
    If Me._txtNumFac.Text = String.Empty Then
      Me.Wizard1.CurrentPage.FinishEnabled = False
      Exit Sub
    End If
    If Not IsNumeric(Me._txtNumFac.Text) Then
      Me.Wizard1.CurrentPage.FinishEnabled = False
      Exit Sub
    End If
    Me.Wizard1.CurrentPage.FinishEnabled = True
  End Sub

  Private Sub txtTolerance_keypress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtTolerance.KeyPress
    Dim obj As TextBox = DirectCast(eventSender, TextBox)
    Dim keyChar As Char = eventArgs.KeyChar
    ' Handled takes the RejectNonNumericKey result, so True swallows the key before it reaches the
    ' box.
    eventArgs.Handled = NativeMethods.RejectNonNumericKey(obj, keyChar, False)
  End Sub

  Private Sub txtNumFac_keypress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtNumFac.KeyPress
    Dim obj As TextBox = DirectCast(eventSender, TextBox)
    Dim keyChar As Char = eventArgs.KeyChar
    eventArgs.Handled = NativeMethods.RejectNonNumericKey(obj, keyChar, False)
  End Sub

  ''' <summary>
  ''' Each edit to the count re-evaluates Finish, because typing alone fires no other check.
  ''' </summary>
  Private Sub txtNumFac_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtNumFac.TextChanged
    Call checkNextbtn2()
  End Sub

  ''' <summary>
  ''' With second True, the facility name and type combos are refilled from the layer's fields; with
  ''' second False, only the customer combo is. Fields with a type up to esriFieldTypeString are
  ''' listed, which covers small integer, integer, single, double and string. OID fields are listed
  ''' as well and become the default name; if there were several, the last one would win. The type
  ''' combo gets no default.
  ''' </summary>
  Private Sub fillFacilities(ByVal lay As String, ByVal second As Boolean)
    Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim i As Integer
    Dim pDsField As ESRI.ArcGIS.Geodatabase.IField = Nothing
    pFeatLayer = LayerLookup.FindLayerByName(lay)
    Dim pDsFields As ESRI.ArcGIS.Geodatabase.IFields
    Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatLayer.FeatureClass
    pDsFields = pFeatCls.Fields

    If second Then
      Me.cmbFacName.Items.Clear()
      Me.cmbFacType.Items.Clear()
      For i = 0 To pDsFields.FieldCount - 1
        pDsField = pDsFields.Field(i)
        If pDsField.Type <= ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
          Call Me.cmbFacName.Items.Add(pDsField.Name)
          Call Me.cmbFacType.Items.Add(pDsField.Name)
        End If
        If pDsField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
          Call Me.cmbFacName.Items.Add(pDsField.Name)
          Call Me.cmbFacType.Items.Add(pDsField.Name)
          Me.cmbFacName.Text = pDsField.Name
        End If
      Next
    Else
      Me.cmbCustName.Items.Clear()
      For i = 0 To pDsFields.FieldCount - 1
        pDsField = pDsFields.Field(i)
        If pDsField.Type <= ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
          Call Me.cmbCustName.Items.Add(pDsField.Name)
        End If
        If pDsField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
          Call Me.cmbCustName.Items.Add(pDsField.Name)
          Me.cmbCustName.Text = pDsField.Name
        End If
      Next
    End If
  End Sub

  Private Sub cmdResult2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResult2.Click
    ' Works like cmdResultShape_Click with the roles of the two boxes swapped.
    If AppContext.GetNewOutput(ResourceLoader.GetString(203880), resultTarget2, Me) Then
      If resultTarget2.fullName = Me.txtResult.Text Then
        Me.txtResult2.Text = String.Empty
      Else
        Me.txtResult2.Text = resultTarget2.fullName
      End If
    Else
      Me.txtResult2.Text = String.Empty
    End If
    Call checkNextbtn2()
  End Sub
End Class
End Namespace
