' Runs a wizard that builds a new feature class from a feature layer in the current map and adds
' the result to the focus map. Choosing a layer stores its spatial reference in pSR and fills the
' ID and measure field combos. The output button stores the target in outputClass. CheckWizard and
' MethodPage_Activate turn the Next and Finish buttons on or off from those choices. FinishClick
' turns the radio buttons into resource strings, may delete an existing output class, calls one of
' the App.RouteBuilder methods with pSR, and reports the outcome through App.ResultLogoForm.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem

Namespace JalneVik
Public Class CreateRoutesWizard

  ''' <summary>
  ''' Set by App.AppContext.SelectOutputClass in cmdResultShape_Click. FinishClick reads its
  ''' fullName, classReplace and location fields, so it must be set before Finish.
  ''' </summary>
  Private outputClass As App.AppContext.DatasetNameInfo

  ''' <summary>
  ''' Spatial reference given to the builder. Selecting a layer sets it to the layer's own
  ''' reference; the SpatialRefButton handler replaces it with the user's choice only when the
  ''' layer's reference can be projected to that choice.
  ''' </summary>
  Private pSR As ISpatialReference

  Public Sub New()
    System.Windows.Forms.Application.DoEvents()
    InitializeComponent()

    ' A Nothing result and an empty collection both close the form before any help text is set, so
    ' the wizard only goes on when at least one layer name comes back.
    Dim layList As New Collection
    layList = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(9338))
    If layList Is Nothing Then
      MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
      Close()
      Exit Sub
    End If
    If layList.Count = 0 Then
      MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
      Close()
      Exit Sub
    End If
    ' The lookup result is a VB Collection, which is indexed from 1.
    For i As Integer = 1 To layList.Count
      cmbLay.Items.Add(layList(i))
    Next

    ' All three pages share the layer page's help text; the spatial reference handler puts it back
    ' into labDescription after clearing an error.
    LayerPage.HelpText = App.ResourceLoader.ane(252026)
    MethodPage.HelpText = LayerPage.HelpText
    OptionsPage.HelpText = LayerPage.HelpText
  End Sub

  ''' <summary>
  ''' F1 on the form opens the same help topic as the wizard's Help button.
  ''' </summary>
  Private Sub Controls_ValueChange(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    Select Case e.KeyCode
      Case System.Windows.Forms.Keys.F1
        Dim pForm As Form = Me
        App.HelpNative.ShowHelp(pForm.Handle.ToInt32, App.ResourceLoader.ane(251965))
    End Select
  End Sub

  ' Wizard Events
  Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
    Dim pForm As Form = Me
    App.HelpNative.ShowHelp(pForm.Handle.ToInt32, App.ResourceLoader.ane(251965))
  End Sub

  Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
    ' Any answer other than Yes keeps the wizard open.
    If MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, App.ResourceLoader.ane(203440)) <> MsgBoxResult.Yes Then Exit Sub
    Me.Close()
  End Sub

  ''' <summary>
  ''' Recomputes Next and Finish for the method or options page as the wizard moves onto it.
  ''' </summary>
  Private Sub MainWizard_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    If sender Is MethodPage Then
      MethodPage_Activate()
    ElseIf sender Is OptionsPage Then
      OptionsPage_Activate()
    End If
  End Sub

  ''' <summary>
  ''' The layer, ID field and output come from the first page. The method radio picks one of three
  ''' resource strings and the start radios pick one of four location strings. Any exception goes to
  ''' the Catch, which reports the failure and leaves the wizard open.
  ''' </summary>
  Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
    Dim pMxApp As ESRI.ArcGIS.Framework.IApplication
    Dim pMxDoc As IMxDocument
    Dim pMap As IMap
    Dim lay As IFeatureLayer
    Dim fc As IFeatureClass
    Dim fc2 As IFeatureClass

    pMxApp = App.AppContext.MxApplication
    pMxDoc = pMxApp.Document
    pMap = pMxDoc.FocusMap

    Try
      With cmbLay
        lay = App.LayerLookup.GrabLayer(.Text)
      End With

      fc = lay.FeatureClass
      Dim fcOut As String = MyBase.Text
      Dim idField As String = cmbIdField.Text

      Dim outFc As String = outputClass.fullName

      ' If replacing the existing class fails, a red error is shown, txtResult is cleared and the
      ' wizard stays open without building anything.
      If outputClass.classReplace Then
        If Not App.AppContext.DeleteExistingClass(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) Then
          MainWizard.labDescription.Text = App.ResourceLoader.ane(203465) + outputClass.fullName + App.ResourceLoader.ane(203500)
          MainWizard.labDescription.ForeColor = Color.Red
          txtResult.Text = ""
          Exit Sub
        End If
      End If

      ' The Select Case below matches against these same ane keys, so both places must use the
      ' same ones. From-To is the fallback when neither None nor Single is checked.
      Dim ptType As String
      If MethodNoneRadio.Checked Then
        ptType = App.ResourceLoader.ane(62769)
      ElseIf MethodSingleRadio.Checked Then
        ptType = App.ResourceLoader.ane(252012)
      Else
        ptType = App.ResourceLoader.ane(252019)
      End If

      Dim typeM As String = cmbM.Text
      Dim typeMFrom As String = cmbMFrom.Text
      Dim typeMTo As String = cmbMTo.Text
      Dim typeLoc As String
      If StartOption0Radio.Checked Then
        typeLoc = App.ResourceLoader.ane(89029)
      ElseIf StartOption1Radio.Checked Then
        typeLoc = App.ResourceLoader.ane(89034)
      ElseIf StartOption2Radio.Checked Then
        typeLoc = App.ResourceLoader.ane(89019)
      Else
        typeLoc = App.ResourceLoader.ane(89024)
      End If

      Dim useselected As Boolean = SelectedOnlyCheck.Checked

      Dim err As String = String.Empty
      Dim oFrm As New App.ResultLogoForm

      oFrm.Text = fcOut

      ' On a False result, err is shown in the result form, placed 20 pixels up and left of the
      ' wizard, and the wizard closes.
      If Not App.KeyTable.ew(fc, err, Nothing) Then
        oFrm.ResultLabel.Text = err

        oFrm.StartPosition = FormStartPosition.Manual
        oFrm.Left = Me.Left - 20
        oFrm.Top = Me.Top - 20
        oFrm.Owner = Owner
        Dim dr As DialogResult = oFrm.ShowDialog
        Me.Close()
        Me.Finalize()
        Exit Sub
      End If

      App.DialogHelper.ShowMessage(App.ResourceLoader.ane(155480), fcOut, True)

      ' FeatureCount(Nothing) counts every feature in the class. On failure the progress message
      ' is closed with the same two calls used on success, and the wizard closes without showing
      ' the result form.
      If Not App.KeyTable.gc(App.KeyTable.fc(100, fc.FeatureCount(Nothing))) Then
        Dim idel As Boolean = App.NativeMethods.ht(fcOut)
        App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), fcOut, True)
        App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
        oFrm.Dispose()
        Me.Close()
        Me.Finalize()
        Exit Sub
      End If

      fc2 = Nothing
      ' None and Single both build from the start-corner option; None passes an empty measure
      ' field instead of cmbM. From-To uses the two measure fields and ignores typeLoc and the
      ' selected-only flag.
      Select Case ptType
        Case App.ResourceLoader.ane(62769)
          fc2 = App.RouteBuilder.RoutesFromStartCorner(fc, outFc, idField, typeLoc, useselected, "", pSR)
        Case App.ResourceLoader.ane(252012)
          fc2 = App.RouteBuilder.RoutesFromStartCorner(fc, outFc, idField, typeLoc, useselected, typeM, pSR)
        Case App.ResourceLoader.ane(252019)
          fc2 = App.RouteBuilder.RoutesFromMeasureFields(fc, outFc, idField, typeMFrom, typeMTo, pSR)
      End Select

      ' A Nothing result counts as failure. err is shown if it holds text; otherwise a generic
      ' resource message is shown.
      If Not fc2 Is Nothing Then

        App.LayerLookup.AddFeatureClassToMap(fc2, pMap)
        oFrm.ResultLabel.Text = App.ResourceLoader.ane(137087)
        App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), fcOut, True)
        App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
      Else
        If err = String.Empty Then
          oFrm.ResultLabel.Text = App.ResourceLoader.ane(203690)
        Else
          oFrm.ResultLabel.Text = err
        End If
        App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), fcOut, True)
        App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
      End If

      ' The result form opens as a modal dialog at the wizard's position, and the wizard closes
      ' only after it is dismissed.
      oFrm.StartPosition = FormStartPosition.Manual
      oFrm.Left = Me.Left
      oFrm.Top = Me.Top
      oFrm.Owner = Owner
      oFrm.ShowDialog()

      Me.Close()
      Me.Finalize()

    Catch ex As Exception
      App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), MyBase.Text, True)
      App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
      MsgBox(ex.Message, MsgBoxStyle.OkOnly, MyBase.Text)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
    End Try

  End Sub

  ''' <summary>
  ''' Selecting a layer resets pSR to the layer's reference, which replaces any earlier user choice.
  ''' It also refills the field combos and shows the output and ID controls.
  ''' </summary>
  Private Sub cmbLay_SelectionChangeCommited(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    Dim lay As IFeatureLayer
    With cmbLay
      lay = App.LayerLookup.GrabLayer(.Text)
    End With
    Dim fc As IFeatureClass = lay.FeatureClass

    Dim geomds As IGeoDataset = fc
    Dim sref As ISpatialReference = geomds.SpatialReference
    SpatialRefLabel.Text = sref.Name

    pSR = sref
    OnLayerSelected(cmbLay.Text)

    cmdResultShape.Visible = True
    txtResult.Visible = True
    labS1.Visible = True
    labS2.Visible = True
    cmbIdField.Visible = True

    SpatialRefGroup.Visible = True

    CheckWizard()
  End Sub

  Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

    ' A layer must be chosen before picking an output. A failed or cancelled pick clears
    ' txtResult, and CheckWizard then keeps Next off.
    If cmbLay.SelectedIndex < 0 Then
      MsgBox(App.ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(148))
      Exit Sub
    End If

    If App.AppContext.SelectOutputClass(App.ResourceLoader.ane(203880), outputClass, Me) Then
      txtResult.Text = outputClass.fullName
    Else
      txtResult.Text = String.Empty
    End If

    CheckWizard()
  End Sub

  ''' <summary>
  ''' Each check exits early, so the first missing item decides. Example: a layer and an ID field
  ''' are chosen but txtResult is empty, so Next stays off.
  ''' </summary>
  Private Sub CheckWizard()

    If cmbLay.SelectedIndex < 0 Then
      MainWizard.CurrentPage.NextEnabled = False
      Exit Sub
    End If

    If cmbIdField.SelectedIndex < 0 Then
      MainWizard.CurrentPage.NextEnabled = False
      Exit Sub
    End If

    If txtResult.Text = String.Empty Then
      MainWizard.CurrentPage.NextEnabled = False
      Exit Sub
    End If

    MainWizard.CurrentPage.NextEnabled = True
  End Sub

  Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Dim txt As TextBox = CType(sender, TextBox)
    ' A True result sets Handled, which stops the key from reaching the box.
    e.Handled = App.NativeMethods.FilterNumericKey(txt, e.KeyChar, False)
  End Sub

  Private Sub MethodPageControls_ValueChange(ByVal sender As Object, ByVal e As System.EventArgs)
    MethodPage_Activate()
  End Sub

  ''' <summary>
  ''' Opens a spatial reference picker that starts from the layer's reference and keeps its XY, Z
  ''' and M precision flags. If the layer's reference cannot be projected to the choice, pSR reverts
  ''' to the layer's reference and a red message is shown. A Nothing result also reverts pSR.
  ''' </summary>
  Private Sub cmbLayT_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpatialRefButton.Click
    Dim lay As IFeatureLayer
    With cmbLay
      lay = App.LayerLookup.GrabLayer(.Text)
    End With
    Dim fc As IFeatureClass = lay.FeatureClass

    Dim geomds As IGeoDataset = fc
    Dim sref As ISpatialReference = geomds.SpatialReference
    pSR = App.NativeMethods.GetUserSpatialRef(sref, sref.HasXYPrecision, sref.HasZPrecision, sref.HasMPrecision, Me.Handle.ToInt32)
    If Not pSR Is Nothing Then
      If Not App.NativeMethods.CanProject(sref, pSR) Then
        pSR = sref
        MainWizard.labDescription.Text = App.ResourceLoader.ane(209651)
        MainWizard.labDescription.ForeColor = Color.Red
        Exit Sub
      Else
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        SpatialRefLabel.Text = pSR.Name
      End If
    Else
      pSR = sref
      SpatialRefLabel.Text = sref.Name
    End If

    CheckWizard()
  End Sub

  ''' <summary>
  ''' None always allows Next. Single allows Next only once a measure field is chosen. From-To never
  ''' allows Next and allows Finish once both From and To are chosen. Example: From-To with only
  ''' cmbMFrom selected leaves both buttons off.
  ''' </summary>
  Private Sub MethodPage_Activate()
    If MethodNoneRadio.Checked Then
      MainWizard.CurrentPage.FinishEnabled = False
      MainWizard.CurrentPage.NextEnabled = True
      Exit Sub
    End If
    If MethodSingleRadio.Checked Then
      MainWizard.CurrentPage.FinishEnabled = False
      If cmbM.SelectedIndex < 0 Then
        MainWizard.CurrentPage.NextEnabled = False
      Else
        MainWizard.CurrentPage.NextEnabled = True
      End If
      Exit Sub
    End If

    If MethodFromToRadio.Checked Then
      MainWizard.CurrentPage.NextEnabled = False
      If cmbMFrom.SelectedIndex < 0 Or cmbMTo.SelectedIndex < 0 Then
        MainWizard.CurrentPage.FinishEnabled = False
      Else
        MainWizard.CurrentPage.FinishEnabled = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Reaching the options page always enables Finish.
  ''' </summary>
  Private Sub OptionsPage_Activate()
    MainWizard.CurrentPage.FinishEnabled = True
  End Sub

  ''' <summary>
  ''' Numeric fields (small integer, integer, single, double) go into the ID combo and all three
  ''' measure combos. String fields go only into the ID combo, and other types are skipped. Example:
  ''' OBJECTID (OID), NAME (string) and KM (double) give ID choices NAME and KM, and measure choices
  ''' KM.
  ''' </summary>
  Private Sub OnLayerSelected(ByVal strTextLayer As String)
    Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFeatField As ESRI.ArcGIS.Geodatabase.IField = Nothing
    Dim pLay As IFeatureLayer = App.LayerLookup.GrabLayer(strTextLayer)

    Dim pfieldsEdit As IFields
    With pLay
      pFC = .FeatureClass
      pfieldsEdit = pFC.Fields
    End With

    With Me
      ' Clearing drops earlier selections, so the CheckWizard call that follows in the layer
      ' handler turns Next off until an ID field is picked again.
      cmbIdField.Items.Clear()
      cmbM.Items.Clear()
      cmbMFrom.Items.Clear()
      cmbMTo.Items.Clear()
      For j As Integer = 0 To pfieldsEdit.FieldCount - 1
        pFeatField = pfieldsEdit.Field(j)
        With cmbIdField
          Select Case pFeatField.Type
            Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble

              .Items.Add(pFeatField.Name)

              cmbM.Items.Add(pFeatField.Name)

              cmbMFrom.Items.Add(pFeatField.Name)
              cmbMTo.Items.Add(pFeatField.Name)
            Case esriFieldType.esriFieldTypeString
              .Items.Add(pFeatField.Name)

          End Select

        End With
      Next
    End With
  End Sub

  ''' <summary>
  ''' Each method radio enables only the combos its method uses, then recomputes the page buttons.
  ''' </summary>
  Private Sub MethodFromToRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MethodFromToRadio.Click
    cmbMFrom.Enabled = True
    cmbMTo.Enabled = True
    cmbM.Enabled = False
    MethodPage_Activate()
  End Sub

  Private Sub MethodSingleRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MethodSingleRadio.Click
    cmbMFrom.Enabled = False
    cmbMTo.Enabled = False
    cmbM.Enabled = True
    MethodPage_Activate()
  End Sub

  Private Sub MethodNoneRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MethodNoneRadio.Click
    cmbMFrom.Enabled = False
    cmbMTo.Enabled = False
    cmbM.Enabled = False
    MethodPage_Activate()
  End Sub

  ''' <summary>
  ''' Changing any measure combo recomputes the method page buttons.
  ''' </summary>
  Private Sub cmbM_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbM.SelectedIndexChanged
    MethodPage_Activate()
  End Sub

  Private Sub cmbMFrom_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMFrom.SelectedIndexChanged
    MethodPage_Activate()
  End Sub

  Private Sub cmbMTo_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMTo.SelectedIndexChanged
    MethodPage_Activate()
  End Sub

End Class
End Namespace
