' Converts a polygon layer picked by the user into a polyline feature class, using one of three
' modes chosen by the string passed to the constructor. The constructor fills the layer combo with
' polygon layers for that mode and sets the captions and help text. FunFlag keeps the mode, and
' the help handlers and the finish handler compare it again to choose topics and the conversion
' routine. The user picks a layer, then an output class through a dialog that fills resClass, and
' check4Finish enables Finish only when both are set. Finish checks the output location when
' resClass.classReplace is set, runs the conversion, logs the outcome, shows a modal result form
' and closes the wizard.
Option Strict Off
Imports NorlaTro
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports App

Namespace JalneVik
Public Class PolygonToPolylineWizard
  ''' <summary>
  ''' Mode string from the constructor. Every mode-dependent branch compares it against resource
  ''' strings 141416, 141814 and 141803, and any other value leaves all of those branches untaken.
  ''' </summary>
  Dim FunFlag As String
  ''' <summary>
  ''' Output class chosen in cmdResultShape_Click. FinishClick reads its fullName, classReplace and
  ''' location fields, and Finish can only be enabled after txtResult has been filled from it.
  ''' </summary>
  Dim resClass As App.AppContext.DatasetNameInfo
    '---------------------------------------------------------------------
    Public Sub New(ByVal sFun As String)
    ''---------------------------------------------------------------------
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        FunFlag = sFun
        ' Starts as an empty collection, so a mode matching none of the three branches reaches the
        ' Count = 0 check below rather than the Nothing check.
        Dim layerCol As Collection = New Collection
        If FunFlag = ResourceLoader.getLANG(141416) Then
            layerCol = LayerLookup.getPoygonLayer(ResourceLoader.getLANG(9171))
        ElseIf FunFlag = ResourceLoader.getLANG(141814) Then
            layerCol = LayerLookup.getPoygonLayer(ResourceLoader.getLANG(9338))
        ElseIf FunFlag = ResourceLoader.getLANG(141803) Then
            layerCol = LayerLookup.getPoygonLayer(ResourceLoader.getLANG(54208))
        End If
        ' A Nothing result and an empty list show the same message and close the form. Exit Sub
        ' then skips filling the combo and setting the captions.
        If layerCol Is Nothing Then
            Dim msg As MsgBoxResult = MsgBox(ResourceLoader.getLANG(203921), MsgBoxStyle.OkOnly, ResourceLoader.getLANG(203980))
            Me.Close()
            Exit Sub
        ElseIf layerCol.Count = 0 Then
            Dim msg As MsgBoxResult = MsgBox(ResourceLoader.getLANG(203921), MsgBoxStyle.OkOnly, ResourceLoader.getLANG(203980))
            Me.Close()
            Exit Sub
        End If
        ' Collection items are one-based, so the loop runs from 1 to Count.
        For i As Integer = 1 To layerCol.Count
            Me.cmbLay.Items.Add(layerCol.Item(i))
        Next
        ' Me.Text set here is reused later in FinishClick as the log entry name and as the result
        ' form caption.
        If FunFlag = ResourceLoader.getLANG(141416) Then
            Me.labS0.Text = ResourceLoader.getLANG(219290)
            Me.Text = ResourceLoader.getLANG(219138)
            MainWizard.HelpTitle = ResourceLoader.getLANG(12370)
            ResultPage.HelpText = ResourceLoader.getLANG(219341)
        ElseIf FunFlag = ResourceLoader.getLANG(141814) Then
            Me.labS0.Text = ResourceLoader.getLANG(219553)
            Me.Text = ResourceLoader.getLANG(219606)
            MainWizard.HelpTitle = ResourceLoader.getLANG(43786)
            ResultPage.HelpText = ResourceLoader.getLANG(219665)
        ElseIf FunFlag = ResourceLoader.getLANG(141803) Then
            Me.labS0.Text = ResourceLoader.getLANG(219768)
            Me.Text = ResourceLoader.getLANG(219825)
            MainWizard.HelpTitle = ResourceLoader.getLANG(43989)
            ResultPage.HelpText = ResourceLoader.getLANG(219884)
        End If
    End Sub 'New

    '---------------------------------------------------------------------
    Private Sub PolygonToPolylineWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    '---------------------------------------------------------------------
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Only F1 is handled, and it opens the same mode-specific help topic as the wizard's Help
        ' button.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                    If FunFlag = ResourceLoader.getLANG(141416) Then
                        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.getLANG(219191))
                    ElseIf FunFlag = ResourceLoader.getLANG(141814) Then
                        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.getLANG(219224))
                    ElseIf FunFlag = ResourceLoader.getLANG(141803) Then
                        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.getLANG(219257))
                    End If
        End Select
    End Sub 'KeyDown
    '---------------------------------------------------------------------
  Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
  '---------------------------------------------------------------------
        If FunFlag = ResourceLoader.getLANG(141416) Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.getLANG(219191))
        ElseIf FunFlag = ResourceLoader.getLANG(141814) Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.getLANG(219224))
        ElseIf FunFlag = ResourceLoader.getLANG(141803) Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.getLANG(219257))
        End If
    End Sub

    '---------------------------------------------------------------------
  Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
  '---------------------------------------------------------------------
    Dim msg As MsgBoxResult
    ' The form closes only on Yes. No leaves the wizard open with its selections intact.
    msg = MsgBox(ResourceLoader.getLANG(203355), MsgBoxStyle.YesNo + _
      MsgBoxStyle.Question, ResourceLoader.getLANG(203440))
    If msg = MsgBoxResult.No Then
      Exit Sub
    End If
    Me.Close()
  End Sub

  '---------------------------------------------------------------------
  Private Sub MainWizard_OnMoveNext(ByVal CurrentPageIndex As WizardPage) Handles MainWizard.OnMoveNext
  '---------------------------------------------------------------------
    'Not used in this case 
  End Sub

  '---------------------------------------------------------------------
  Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
  '---------------------------------------------------------------------
      Dim pApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
      Dim pMxDoc As IMxDocument = pApp.Document
      Dim pMap As IMap = pMxDoc.FocusMap
      Dim resFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim sEntry As String = Me.Text
        Dim sFclassName As String = cmbLay.Text
        ' Looks up the layer by the combo text, which is the item added from the layer collection
        ' in the constructor.
        Dim pFlay As IFeatureLayer = LayerLookup.getLayer(sFclassName)
        Dim pFClass As IFeatureClass = pFlay.FeatureClass
        Dim sOutputName As String = resClass.fullName
        Dim sMsg As String
        ' On a failed location check the wizard stays open, shows the error in red and clears the
        ' output name. It then re-runs check4Finish so Finish stays disabled until a new output is
        ' chosen.
        If resClass.classReplace = True Then
            If App.AppContext.checkInMemoryWorkspace(resClass.locationPath, resClass.baseName, resClass.locationCategory) = False Then
                Me.MainWizard.labDescription.Text = ResourceLoader.getLANG(203465) & resClass.fullName & ResourceLoader.getLANG(203500)
                Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                check4Finish()
                Exit Sub
            End If
        End If
        ' sMsg is never assigned again in this method, so a failed conversion always shows the
        ' generic failure text 203690.
        sMsg = String.Empty
        Dim msgForm As ResultLogoForm = New ResultLogoForm
        msgForm.Text = sEntry
        Dim sFld As String = ResourceLoader.getLANG(155480)
        ' Logs the start of the operation under the field from resource 155480 before any
        ' conversion runs.
        DialogHelper.setEntry(sFld, sEntry, True)
        resFClass = Nothing
        ' Picks the conversion routine by mode. All three get the source class, the output name
        ' and resource 54199, and the second also gets an empty extra argument. An unmatched mode
        ' leaves resFClass as Nothing and takes the failure branch.
        If FunFlag = ResourceLoader.getLANG(141416) Then
            resFClass = FeatureClassBuilder2.PolygonToPolyline(pFClass, sOutputName, ResourceLoader.getLANG(54199))
        ElseIf FunFlag = ResourceLoader.getLANG(141814) Then
            resFClass = FeatureClassBuilder2.PolygonToPolylineEx(pFClass, sOutputName, ResourceLoader.getLANG(54199), "")
        ElseIf FunFlag = ResourceLoader.getLANG(141803) Then
            resFClass = FeatureClassBuilder2.PolygonToPolylineAlt(pFClass, sOutputName, ResourceLoader.getLANG(54199))
        End If
        If Not resFClass Is Nothing Then
            ' On success the result class is passed with the focus map to RemoveLayerFromMap
            ' before the success text and log entries are set.
            LayerLookup.RemoveLayerFromMap(resFClass, pMap)
            msgForm.ResultLabel.Text = ResourceLoader.getLANG(137087)
            DialogHelper.setEntry(ResourceLoader.getLANG(54127), sEntry, True)
            DialogHelper.setEntry(ResourceLoader.getLANG(54036), "", False)
        Else
            ' Both outcomes end with an entry for resource 54036 whose flag is False, after the
            ' success or failure entry.
            If sMsg = String.Empty Then
                msgForm.ResultLabel.Text = ResourceLoader.getLANG(203690)
            Else
                msgForm.ResultLabel.Text = sMsg
            End If
            DialogHelper.setEntry(ResourceLoader.getLANG(54021), sEntry, True)
            DialogHelper.setEntry(ResourceLoader.getLANG(54036), "", False)
        End If
        ' A manual start position at the wizard's Left and Top places the result form over the
        ' wizard. It is shown modally and disposed after closing, and only then does the wizard
        ' close.
        msgForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    msgForm.Left = Me.Left
    msgForm.Top = Me.Top
    msgForm.Owner = Me.Owner
        msgForm.ShowDialog()
        msgForm.Dispose()
        Me.Close()
        ' The document and map references are shared with the host and are left for it to manage.
  End Sub

  '---------------------------------------------------------------------
  Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
  '---------------------------------------------------------------------
    Me.labS1.Visible = True
    ' The output controls stay hidden until a layer is chosen. Finish is re-evaluated on every
    ' change of selection.
    Me.txtResult.Visible = True
    Me.cmdResultShape.Visible = True
    check4Finish()
  End Sub

  '----------------------------------------------------------------------
  Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
  '----------------------------------------------------------------------
      If Me.cmbLay.SelectedIndex < 0 Then
          Dim msg As MsgBoxResult = MsgBox(ResourceLoader.getLANG(205145), MsgBoxStyle.OkOnly, ResourceLoader.getLANG(148))
          Exit Sub
      End If
      Dim sContext As String = ResourceLoader.getLANG(203880)
      ' The dialog fills resClass. If it returns False, the output text is cleared, so
      ' check4Finish turns Finish off.
      If App.AppContext.showResClassDialog(sContext, resClass, Me) = True Then
          txtResult.Text = resClass.fullName
      Else
          txtResult.Text = String.Empty
      End If
      check4Finish()
  End Sub

  '---------------------------------------------------------------------
  Private Sub check4Finish()
  '---------------------------------------------------------------------
    If Me.cmbLay.SelectedIndex < 0 Then
      MainWizard.CurrentPage.FinishEnabled = False
      Exit Sub
    End If
    If txtResult.Text = String.Empty Then
      MainWizard.CurrentPage.FinishEnabled = False
    Else
      MainWizard.CurrentPage.FinishEnabled = True
    End If
  End Sub

End Class
End Namespace
