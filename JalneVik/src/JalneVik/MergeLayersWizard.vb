Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports App


Namespace JalneVik
Public Class MergeLayersWizard

#Region "Class level variables and properties "
  Private GWWorkspace As AppContext.WorkspaceInfo
  ''' <summary>
  ''' Filled in place by AppContext.showSaveDataDialog. Finish then reads its fullName, its
  ''' classReplace flag and its location fields.
  ''' </summary>
  Private GWResultDataset As AppContext.DatasetNameInfo
#End Region

#Region "Class initialisation /termination"
  '#############################################################
  '######             Class initialisation
  '#############################################################
  Public Sub New()
    MyBase.New()

    Application.DoEvents()

    '##################################################################
    '###               Initialisation specifique       
    '##################################################################
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    '##################################################################
    '###              Code propre au form   
    '##################################################################
    Dim j As Integer

    'Load Layer names and add it to Outbox
    Dim LyNameColl As New Collection
    ' A Nothing result and an empty collection both lead to the same message, after which the
    ' constructor closes the form and stops.
    LyNameColl = LayerLookup.collectLayerNames(ResourceLoader.getString(111004))

    If LyNameColl Is Nothing Then
      Dim LCMsgResut As MsgBoxResult = MsgBox(ResourceLoader.getString(203921), MsgBoxStyle.OkOnly, ResourceLoader.getString(203980))
      Me.Close()
      Exit Sub
    End If

    If LyNameColl.Count = 0 Then
      Dim LCMsgResut As MsgBoxResult = MsgBox(ResourceLoader.getString(203921), MsgBoxStyle.OkOnly, ResourceLoader.getString(203980))
      Me.Close()
      Exit Sub
    End If

    ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
    For j = 1 To LyNameColl.Count
      Me.cmbLay.Items.Add(LyNameColl.Item(j))
    Next

    Me.SelectLayerPage.HelpText = ResourceLoader.getString(230677)
  End Sub

#End Region

  '###############################################################
  'Specials processes to display the user manual

  Private Sub MergeLayersWizard_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    '#############################################################
    Select Case e.KeyCode
      ' F1 opens the same help topic as the wizard's Help button.
      Case Keys.F1
        Call HelpNative.showHelp(Me.Handle.ToInt32, ResourceLoader.getString(230464))
        Exit Sub
    End Select
  End Sub

  Private Sub SelectTool_HelpClick() Handles MainWizard.HelpClick
    '#############################################################
    Call HelpNative.showHelp(Me.Handle.ToInt32, ResourceLoader.getString(230464))
  End Sub

  Private Sub SelectTool_CancelClick() Handles MainWizard.CancelClick
    '#############################################################
    Dim MsgRes As MsgBoxResult

    ' Only an explicit Yes closes the wizard; any other answer leaves it open with its inputs
    ' intact.
    MsgRes = MsgBox(ResourceLoader.getString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.getString(203440))
    If MsgRes <> MsgBoxResult.Yes Then Exit Sub

    Me.Close()
  End Sub

  Private Sub Select_OnMoveNext(page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    ' Verification runs only when the wizard moves onto the result page, so Finish reflects
    ' txtResult as it was at that moment.
    If page Is Me.ResultPage Then verifyInputDatas()  'Test the validity of the input values
  End Sub

#Region "Wizardpage Start processs and final input data verification"
  '#############################################################
  Private Sub Select_FinishClick() Handles MainWizard.FinishClick
    '#############################################################
    Dim LpApplication As IApplication = CType(AppContext.MxApplication, IApplication)
    Dim LpMxdocument As IMxDocument = CType(LpApplication.Document, IMxDocument)
    Dim LpMap As IMap = LpMxdocument.FocusMap

    Dim LsWindowstitle As String = Me.Text

    ' Any exception ends the process with its message shown, and the wizard stays open.
    Try
      'Launch the process

      LsWindowstitle = Me.Text
      Dim LsLayerToMerge As String = Me.cmbLay.Text
      Dim LsDestFullName As String = Me.GWResultDataset.fullName
      Dim LoSourceFClassList As IFeatureClass() = Nothing


      ' The dataset constraint test runs only when the user chose to replace the target. On
      ' failure the message is shown in red, the output name is cleared and the wizard stays open.
      If Me.GWResultDataset.classReplace = True Then  'The user choose to replace the target feature class
        If AppContext.testDatasetConstraints(Me.GWResultDataset.locationPath, Me.GWResultDataset.baseName, Me.GWResultDataset.locationCategory) = False Then
          'Test failed
          Me.MainWizard.labDescription.Text = ResourceLoader.getString(203465) & Me.GWResultDataset.fullName & ResourceLoader.getString(203500)
          Me.MainWizard.labDescription.ForeColor = Color.Red
          Me.txtResult.Text = ""
          Exit Sub
        End If
      End If

      'load the source Fc in the table LoSourceFClassList
      ReDim LoSourceFClassList(Me.FeatureList.SelectedItems.Count)
      Dim i As Integer

      ' Selected items are read by zero-based index. A name with no matching map layer leaves a
      ' Nothing entry, which is passed on to mergeLayers as it stands.
      For i = 0 To (Me.FeatureList.SelectedItems.Count - 1)
        Dim sFC As String = CStr(Me.FeatureList.SelectedItems.Item(i))
        Dim LpLayerToLoadFromMap As IFeatureLayer = LayerLookup.loadLayerByName(sFC)

        If Not LpLayerToLoadFromMap Is Nothing Then
          LoSourceFClassList(i) = LpLayerToLoadFromMap.FeatureClass
        Else
          LoSourceFClassList(i) = Nothing
        End If
      Next

      Dim LmsgResult As String = String.Empty

      Dim resultForm As New ResultLogoForm
      resultForm.Text = LsWindowstitle

      ' The layer chosen in the combo is passed separately from the selected list layers as the
      ' second argument to mergeLayers.
      Dim LayerToMerge As IFeatureClass = LayerLookup.loadLayerByName(LsLayerToMerge).FeatureClass

      Call DialogHelper.addMsg(ResourceLoader.getString(155480), LsWindowstitle, True)

      Dim LpFClass As IFeatureClass = Nothing
      ' A Nothing return is treated as a failed merge and selects the failure text for the result
      ' form.
      LpFClass = FeatureMerger.mergeLayers(LoSourceFClassList, LayerToMerge, LsDestFullName)

      If Not LpFClass Is Nothing Then

        LayerLookup.loadFeatureClassInTheMap(LpFClass, LpMap)

        resultForm.ResultLabel.Text = ResourceLoader.getString(137087)

        Call DialogHelper.addMsg(ResourceLoader.getString(54127), LsWindowstitle, True)
        ' The call with resource 54036, an empty title and False ends both branches, and the Catch
        ' block makes it too.
        Call DialogHelper.addMsg(ResourceLoader.getString(54036), "", False)
      Else
        If LmsgResult = String.Empty Then
          resultForm.ResultLabel.Text = ResourceLoader.getString(203690)
        Else
          resultForm.ResultLabel.Text = LmsgResult
        End If
        Call DialogHelper.addMsg(ResourceLoader.getString(54021), LsWindowstitle, True)
        Call DialogHelper.addMsg(ResourceLoader.getString(54036), "", False)
      End If

      'Launch the dialogbox 
      resultForm.StartPosition = FormStartPosition.Manual
      ' Manual positioning places the result dialog at the wizard's top-left corner, and it shares
      ' the wizard's owner.
      resultForm.Left = Me.Left
      resultForm.Top = Me.Top
      resultForm.Owner = Me.Owner

      ' The result form is modal, so the wizard closes only after the user dismisses it.
      Dim LDialogResult As DialogResult = resultForm.ShowDialog()
      resultForm.Dispose()

      Me.Close()
      Me.Finalize()

    Catch ex As Exception
      Call DialogHelper.addMsg(ResourceLoader.getString(54036), "", False)
      MsgBox(ex.Message, MsgBoxStyle.OkOnly, LsWindowstitle)
    Finally
      ' The document and map references are shared with the host and are left for it to manage.
    End Try
  End Sub

  ''' <summary>
  ''' Shows the output-name controls, then re-evaluates whether Next can be enabled.
  ''' </summary>
  Private Sub GWResultDataset_IOToolClick(sender As Object, e As EventArgs)
    Me.ResultLabel.Visible = True
    Me.txtResult.Visible = True
    Me.cmdResultShape.Visible = True
    EnableNextButton()
  End Sub

  Private Sub cmdResultShape_Click(sender As System.Object, e As System.EventArgs)
    ' The save dialog is offered only after a layer has been chosen in the combo.
    If Me.cmbLay.SelectedIndex < 0 Then
      MsgBox(ResourceLoader.getString(205145), MsgBoxStyle.OkOnly, ResourceLoader.getString(148))
      Exit Sub
    End If

    If AppContext.showSaveDataDialog(ResourceLoader.getString(203880), GWResultDataset, Me) Then
      txtResult.Text = GWResultDataset.fullName
    Else
      txtResult.Text = String.Empty
    End If
    EnableNextButton()
  End Sub

  ''' <summary>
  ''' Next needs a combo selection and at least one selected list item. The output name is not
  ''' checked here; verifyInputDatas handles it.
  ''' </summary>
  Private Sub EnableNextButton()
    '------------------------------------------------------------------------------------
    'Enable the next button is all the field is filled

    If Me.cmbLay.SelectedIndex < 0 Then
      Me.MainWizard.CurrentPage.NextEnabled = False
    ElseIf Me.FeatureList.SelectedItems.Count = 0 Then
      Me.MainWizard.CurrentPage.NextEnabled = False
    Else
      Me.MainWizard.CurrentPage.NextEnabled = True
    End If
  End Sub


  Private Sub txtResult_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
    'IDENTICAL CODE For ALL the FORMS

    Dim txtX As TextBox

    txtX = CType(sender, TextBox)
    ' The shared key filter decides through e.Handled; a True result suppresses the typed
    ' character.
    e.Handled = NativeMethods.fnValidFCNameKeyPress(txtX, e.KeyChar, False)
  End Sub


  Private Sub verifyInputDatas()
    'IDENTICAL CODE For ALL the FORMS

    'Don't enable the finish button if the output layer name is unknown
    If Me.txtResult.Text = String.Empty Then
      Me.MainWizard.CurrentPage.NextEnabled = False
      Me.MainWizard.CurrentPage.FinishEnabled = False
      Exit Sub
    End If

    'Enable the finish button
    Me.MainWizard.CurrentPage.FinishEnabled = True
  End Sub

  Private Sub FeatureList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FeatureList.SelectedIndexChanged
    EnableNextButton()
  End Sub

  ''' <summary>
  ''' Rebuilds the list of merge candidates each time the combo selection changes, so earlier list
  ''' selections are lost.
  ''' </summary>
  Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    '#############################################################

    If Me.cmbLay.SelectedIndex < 0 Then Exit Sub

    'Clear the items found in the listbox before
    Me.FeatureList.Items.Clear()
    Me.SelectLayerLabel.Visible = True
    Me.FeatureList.Visible = True


    Dim LpLayerToLoadFromMap As IFeatureLayer = LayerLookup.loadLayerByName(Me.cmbLay.Text)

    Dim LpFClass As IFeatureClass = LpLayerToLoadFromMap.FeatureClass
    Dim FCName As String = NativeMethods.getFCname(LpFClass)


    ' A feature class name equal to the resource 68506 string stops the fill with a message and
    ' leaves the list empty.
    If FCName = ResourceLoader.getString(68506) Then
      Dim LmsgResult As MsgBoxResult = MsgBox(ResourceLoader.getString(230495), MsgBoxStyle.OkOnly, ResourceLoader.getString(148))
      Exit Sub
    End If


    Dim FCNameList As Collection
    FCNameList = New Collection
    FCNameList = LayerLookup.collectLayerNames(FCName)

    If FCNameList Is Nothing Then
      Dim LmsgResult As MsgBoxResult = MsgBox(ResourceLoader.getString(230592) & Me.cmbLay.Text, MsgBoxStyle.OkOnly, ResourceLoader.getString(203980))
      Exit Sub
    ElseIf FCNameList.Count <= 1 Then
      Dim LmsgResult As MsgBoxResult = MsgBox(ResourceLoader.getString(230592) & Me.cmbLay.Text, MsgBoxStyle.OkOnly, ResourceLoader.getString(203980))
      Exit Sub
    Else
      Dim i As Integer
      For i = 1 To FCNameList.Count
        If FCNameList(i).ToString <> Me.cmbLay.Text Then
          Dim Lindex As Integer = Me.FeatureList.Items.Add(FCNameList(i))
        End If
      Next
      EnableNextButton()
    End If
  End Sub

  ''' <summary>
  ''' This is the handler wired to the button. Unlike cmdResultShape_Click, it does not require a
  ''' combo selection, and it finishes through verifyInputDatas so that Finish follows the new
  ''' output name.
  ''' </summary>
  Private Sub cmdResultShape_Click_1(sender As System.Object, e As System.EventArgs) Handles cmdResultShape.Click
    If AppContext.showSaveDataDialog(ResourceLoader.getString(203880), GWResultDataset, Me) Then
      Me.txtResult.Text = GWResultDataset.fullName
    Else
      Me.txtResult.Text = String.Empty
    End If

    verifyInputDatas()
  End Sub

#End Region
End Class
End Namespace
