' Lets the user pick a polyline layer from the current ArcGIS map, choose an output dataset and a
' start corner or side, then builds a flipped copy of the layer's feature class and adds it to the
' focus map. The constructor fills the layer combo, and choosing a layer reveals the output
' controls. The output button fills _path, and CheckWizardStatus keeps Next disabled until both a
' layer and an output name are set. Reaching the second page enables Finish, which turns the
' chosen option into a tag, runs the flip, logs the outcome and shows a result form.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace JalneVik
Public Class FlipPolylinesWizard

    ''' <summary>
    ''' Filled by OutputDataset in cmdResultShape_Click and read in the Finish handler. The Next
    ''' gating in CheckWizardStatus is what keeps the wizard from reaching Finish before an output
    ''' has been chosen.
    ''' </summary>
    Private _path As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Shared by every instance and guarded by SyncLock in AddWeReference. It holds weak
    ''' references, so listing a form does not keep it alive.
    ''' </summary>
    Private Shared s_refs As New System.Collections.Generic.List(Of System.WeakReference)
    Public Sub New()

        MyBase.New()
        AddWeReference(Me)

        ' This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        'populate layer combo according to map layers
        Dim coll As New Collection
        ' The result is a VB Collection, so its items are numbered from 1.
        coll = App.LayerLookup.GET_UTILITYNETWORKLAYERS_FC(App.ResourceLoader.GetString(9338))
        ' A missing collection and an empty one both give the same message and close the form.
        If coll Is Nothing Then
            Dim msgResp As MsgBoxResult
            msgResp = MsgBox("No polyline layers in the map", MsgBoxStyle.OkOnly, "Missing Layers")
            Me.Close()
            Exit Sub
        End If
        If coll.Count = 0 Then
            Dim msgResp As MsgBoxResult
            msgResp = MsgBox("No polyline layers in the map", MsgBoxStyle.OkOnly, "Missing Layers")
            Me.Close()
            Exit Sub
        End If
        Dim cc As Integer
        ' The loop runs from 1 to Count because Collection indexes start at 1; with three layers
        ' it adds items 1, 2 and 3.
        For cc = 1 To coll.Count
            Me.cmbLay.Items.Add(coll.Item(cc))
        Next

        'set help strings
        Me.FirstPage.HelpText = "Here we give general info on the wizard"
        ' The second page reuses the first page's help text.
        Me.SecondPage.HelpText = Me.FirstPage.HelpText

    End Sub


    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub FlipPolylinesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                App.HelpNative.OpenHTMLBasedHelpDocument(Me.Handle.ToInt32, "flippolylines")
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.OpenHTMLBasedHelpDocument(Me.Handle.ToInt32, "flippolylines")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim ans As MsgBoxResult
        ans = MsgBox("Do you want to quit the wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel Wizard")
        ' Only an explicit No keeps the wizard open.
        If ans = MsgBoxResult.No Then Exit Sub

        Me.Close()

    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish becomes enabled only when moving onto SecondPage; moves to any other page leave
        ' it unchanged.
        If nextPage Is Me.SecondPage Then EnableFinish()

    End Sub



    ' finally
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        ' *********************************************** user setup done, start working

        Dim pMxApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap


        ' The result layer is later added to this focus map.
        pMxApp = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        pMxDoc = pMxApp.Document
        pMap = pMxDoc.FocusMap

        Try

            'get the input featureclass

            Dim wizname As String = Me.Text

            ' The layer is looked up by the combo's display text, so it must match the name shown
            ' in the list.
            Dim featLay As ESRI.ArcGIS.Carto.IFeatureLayer = App.LayerLookup.GET_UTILITYNETWORKLAYERS(Me.cmbLay.Text)
            Dim inFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = featLay.FeatureClass

            'get the output fullpath
            Dim path As String = _path.fullName
            ' When classReplace is set, the target dataset must already exist. If it does not, a
            ' red message is shown, the output text is cleared and the wizard stays open.
            If _path.classReplace = True Then
                If App.AppContext.checkObjClass(_path.locationPath, _path.baseName, _path.locationCategory) = False Then
                    MainWizard.labDescription.Text = "The dataset " & _path.fullName & " does not exist. " & vbCrLf & " The wizard will not execute"
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            'start condition
            Dim tagName As String = String.Empty
            ' The first checked option wins. Corner codes are literal strings, while the four side
            ' tags come from resources. If no option is checked, tagName stays empty.
            If UpperLeftOption.Checked = True Then
                tagName = "UL"
            ElseIf LowerLeftOption.Checked = True Then
                tagName = "LL"
            ElseIf UpperRightOption.Checked = True Then
                tagName = "UR"
            ElseIf LowerRightOption.Checked = True Then
                tagName = "LR"
            ElseIf TopOption.Checked = True Then
                tagName = App.ResourceLoader.GetString(7868)
            ElseIf BottomOption.Checked = True Then
                tagName = App.ResourceLoader.GetString(121009)
            ElseIf LeftOption.Checked = True Then
                tagName = App.ResourceLoader.GetString(74090)
            ElseIf RightOption.Checked = True Then
                tagName = App.ResourceLoader.GetString(74079)
            End If

            ' errMsg goes into FLIP_POLYLINEFEATURES and is read afterwards. When no class comes
            ' back, a non-empty errMsg replaces the generic failure text.
            Dim errMsg As String = String.Empty

            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = wizname

            App.DialogHelper.WriteLog(App.ResourceLoader.GetString(155480), wizname, True)
            ' A non-Nothing result counts as success: it sets the success label, writes two log
            ' lines and adds the new class to the map.
            Dim outFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = App.FeatureClassBuilder.FLIP_POLYLINEFEATURES(inFC, path, tagName, errMsg)
            If outFC IsNot Nothing Then
                resultForm.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54127), wizname, True)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
                App.LayerLookup.ADD_TO_MAP(outFC, pMap)
            Else
                If errMsg = String.Empty Then
                    resultForm.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = errMsg
                End If
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54021), wizname, True)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
            End If

            ' Manual positioning with the wizard's Left and Top places the result form over the
            ' wizard.
            resultForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            ' ShowDialog blocks until the user closes the result form; only then is it disposed
            ' and the wizard closed.
            resultForm.ShowDialog()
            resultForm.Dispose()

            Me.Close()
            Me.Finalize()


        Catch ex As Exception
            ' An exception is only written to the log, and the wizard is not closed here.
            App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
            App.DialogHelper.WriteLog(ex.Message, Me.Text, False)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try


    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Picking a layer reveals the output controls and rechecks whether Next may be enabled.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        CheckWizardStatus()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' No output dataset can be chosen before a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Select a valid polyline layer", MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If
        ' On success _path is filled and its full name shown. Otherwise the text is cleared, which
        ' disables Next.
        If App.AppContext.OutputDataset("Save the output dataset as", _path, Me) Then
            txtResult.Text = _path.fullName
        Else
            txtResult.Text = String.Empty
        End If
        CheckWizardStatus()
    End Sub

    ''' <summary>
    ''' Next is enabled on the current page only when a layer is selected and the output text is not
    ''' empty; either missing value disables it.
    ''' </summary>
    Private Sub CheckWizardStatus()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Return
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub


    ''' <summary>
    ''' One handler serves the Click events of all eight options. It checks them in the same order
    ''' as the Finish handler, so the picture matches the tag that will be used.
    ''' </summary>
    Private Sub opStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftOption.Click, LowerRightOption.Click, UpperRightOption.Click, LowerLeftOption.Click, UpperLeftOption.Click, RightOption.Click, BottomOption.Click, TopOption.Click
        If UpperLeftOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_ul
            Exit Sub
        End If
        If LowerLeftOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_ll
            Exit Sub
        End If
        If UpperRightOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_ur
            Exit Sub
        End If
        If LowerRightOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_lr
            Exit Sub
        End If
        If TopOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_t
            Exit Sub
        End If
        If BottomOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_b
            Exit Sub
        End If
        If LeftOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_l
            Exit Sub
        End If
        If RightOption.Checked = True Then
            Me.FlipPicture.Image = App.ImageResources.flip_r
            Exit Sub
        End If
    End Sub

    Private Sub EnableFinish()
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Shared Sub AddWeReference(ByVal r As Object)
        ' When Count reaches Capacity, dead entries are compacted in place, keeping their order: j
        ' is the write index and i the read index. For example, with capacity 4 and [alive, dead,
        ' alive, dead], entries 0 and 2 move to 0 and 1, j ends at 2, and two entries are removed.
        ' Capacity is then set to 2.
        SyncLock s_refs
            If s_refs.Count = s_refs.Capacity Then
                Dim j As Integer = 0
                For i As Integer = 0 To s_refs.Count - 1
                    Dim wr As WeakReference = s_refs(i)
                    If wr.IsAlive Then
                        If i <> j Then
                            s_refs(j) = s_refs(i)
                        End If
                        j += 1
                    End If
                Next
                s_refs.RemoveRange(j, s_refs.Count - j)
                ' Shrinking Capacity to Count makes the next Add grow the list, so another
                ' compaction waits until the grown capacity is full again.
                s_refs.Capacity = s_refs.Count
            End If
            ' The new reference is always added, whether or not compaction ran.
            s_refs.Add(New WeakReference(r))
        End SyncLock
    End Sub

End Class
End Namespace
