' Builds a new point class in which overlapping points from a chosen map layer are spread apart,
' then adds it to the focus map. The constructor fills the layer list and closes the form when no
' layers are found. Choosing a layer shows its units and reveals the output controls, and the
' output picker stores its choice in outputClass; dispEnableNext enables Next only when both are
' set. Leaving the result page calls dispEnableFinish, which enables Finish once a distance is
' typed. FinishClick reads this form state, runs its checks, calls
' OutputBuilder.createDispersedPointLayer, logs progress through DialogHelper.StringWarning and
' reports the outcome in a ResultLogoForm.
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ETGWCommonApp.ChoiceList1
Namespace JalneVik
Public Class DispersePointsWizard

    ''' <summary>
    ''' Set in cmdResultShape_Click by openRetSaveGWGR. FinishClick reads its fullName, classReplace
    ''' and location fields, so Finish depends on the user having picked an output through that
    ''' dialog.
    ''' </summary>
    Private outputClass As AppContext.DatasetNameInfo

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        '
        'Add any initialization after the InitializeComponent() call

        Dim x As Collection
        x = New Collection
        ' The returned collection replaces the empty one just created. A Nothing result and an
        ' empty one both show the same message and close the form, so the combo box is filled only
        ' when at least one layer comes back.
        x = LayerLookup.Selection_Colect("80")
        If x Is Nothing Then
            Dim Reply As MsgBoxResult
            Reply = MsgBox("Select some Points Layer", MsgBoxStyle.OkOnly, "GeoWizards")
            Me.Close()
            Exit Sub
        Else
            If x.Count = 0 Then
                MsgBox("Select some Points Layer", MsgBoxStyle.OkOnly, "GeoWizards")
                Me.Close()
                Exit Sub
            Else
                Dim i As Integer
                ' VB Collection indices start at 1, so the loop runs from 1 through Count.
                For i = 1 To x.Count
                    LayerComboBox.Items.Add(x(i))
                Next i
            End If
        End If

        ' help
        IntroPage.HelpText = "Disperse Overlapped Points"
        ResultPage.HelpText = IntroPage.HelpText

    End Sub        'New

#End Region

#Region "Form Events"

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button, with the form's window handle as
    ''' the help owner.
    ''' </summary>
    Private Sub DispersePointsWizard_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.F1 : HelpNative.ShowHelpTopic(Me.Handle.ToInt32(), "Disperse_Points.htm")
        End Select

    End Sub

    Private Sub WizardControl_HelpClick() Handles WizardControl.HelpClick
        HelpNative.ShowHelpTopic(Me.Handle.ToInt32(), "Disperse_Points.htm")
    End Sub

    Private Sub WizardControl_CancelClick() Handles WizardControl.CancelClick
        Dim Reply As MsgBoxResult
        ' The form closes only on Yes; No leaves the wizard open with its current state.
        Reply = MsgBox("Are you sure you want to close the wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "GeoWizards")
        If Reply = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub


    Private Sub WizardControl_OnMoveNext(ByVal FromPage As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext

        ' Finish is re-evaluated only when moving on from the result page; moves from other pages
        ' leave its state unchanged.
        Select Case FromPage Is ResultPage
            Case True : dispEnableFinish()
            Case False : 'do nothing
        End Select

    End Sub


    Private Sub WizardControl_FinishClick() Handles WizardControl.FinishClick
        '==========================================================
        ' PURPOSE: the disperse is done just after Finish button is clicked
        '==========================================================

        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pApp = AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim okRes As Boolean
        Dim RedistDistance As Double
        Dim tmpStr1, tmpStr2 As String, Inserted As Boolean
        Dim pFName As String, strQuester As String
        Dim resultForm As ResultLogoForm = Nothing
        Try
            tmpStr1 = Me.Text
            tmpStr2 = Me.LayerComboBox.Text

            pFName = outputClass.fullName
            ' When classReplace is set, the target must have a defined projection at its location.
            ' Otherwise the description turns red, the output box is cleared and the method
            ' returns before any work, leaving the wizard open.
            If outputClass.classReplace Then
                If Not AppContext.isPrjDefined(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) Then
                    WizardControl.labDescription.Text = "It is not possible to give distance information to files " & _
                            outputClass.fullName & " with unknown geographysystem"
                    WizardControl.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            RedistDistance = Convert.ToDouble(ToleranceTextBox.Text)
            ' okRes is the inverse of RandomOption: checked gives False, unchecked gives True. It
            ' becomes the last argument of createDispersedPointLayer.
            Select Case RandomOption.Checked
                Case True : okRes = False
                Case False : okRes = True
            End Select
            ' Starts empty and is passed to isGeographicCoordinate, which may fill it with a
            ' message. The empty test near the end picks between "no changings are done" and that
            ' message.
            strQuester = String.Empty


            resultForm = New ResultLogoForm
            resultForm.Text = tmpStr1
            Dim ptDispFClass As IFeatureClass = Nothing
            Dim pFCLSel As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFc As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pFCLSel = LayerLookup.returnCMBLayer(tmpStr2)
            pFc = pFCLSel.FeatureClass

            ' Test See whether is the case of Geographic coordinates

            If KeyTable.isGeographicCoordinate(pFc, strQuester, Nothing) = False Then
                ' When the coordinate check returns False, its message is shown in the result
                ' form, placed 20 pixels up and left of the wizard. The wizard then closes without
                ' building any output.
                resultForm.ResultLabel.Text = strQuester
                resultForm.StartPosition = FormStartPosition.Manual
                resultForm.Left = Me.Left - 20
                resultForm.Top = Me.Top - 20
                resultForm.Owner = Owner
                Dim frd As DialogResult
                frd = resultForm.ShowDialog
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            Dim reply1 As Boolean
            Dim HistoryString As String
            HistoryString = "System Warning"
            ' Opens the log entry for this run under the form's caption; "Operation ended" or "the
            ' operation failed" and a separator line close it later.
            reply1 = DialogHelper.StringWarning(HistoryString, tmpStr1, True)

            ' The total feature count (no filter) and 100 feed the progress-bar number. If
            ' isProgBar_Num rejects it, the run is logged as ended and the wizard closes with no
            ' output and no result form.
            If KeyTable.isProgBar_Num(KeyTable.create_Num_For_Progres_Bar(100, pFc.FeatureCount(Nothing))) = False Then
                Inserted = NativeMethods.historyText(tmpStr1)
                HistoryString = "Operation ended"
                reply1 = DialogHelper.StringWarning(HistoryString, tmpStr1, True)
                DialogHelper.StringWarning("--------------------", "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' A Nothing return is treated as failure and sends control to the Else branch below.
            ptDispFClass = OutputBuilder.createDispersedPointLayer(pFc, pFName, RedistDistance, okRes)

            If ptDispFClass IsNot Nothing Then
                ' On success the new class is added as a layer to the focus map, and the log gets
                ' "Operation ended" and a separator.
                LayerLookup.returnFeatureLayer(ptDispFClass, pMap)
                resultForm.ResultLabel.Text = "Summary:"
                HistoryString = "Operation ended"
                reply1 = DialogHelper.StringWarning(HistoryString, tmpStr1, True)
                HistoryString = "--------------------"
                reply1 = DialogHelper.StringWarning(HistoryString, "", False)

            Else

                If strQuester = String.Empty Then
                    resultForm.ResultLabel.Text = "no changings are done"
                Else : resultForm.ResultLabel.Text = strQuester
                End If
                HistoryString = "the operation failed"
                reply1 = DialogHelper.StringWarning(HistoryString, tmpStr1, True)
                HistoryString = "--------------------"
                DialogHelper.StringWarning(HistoryString, "", False)
            End If

            ' The result form opens modally at the wizard's own position, owned by the wizard's
            ' owner; the wizard closes only after it is dismissed.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Owner
            Dim th As DialogResult

            th = resultForm.ShowDialog
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            DialogHelper.StringWarning("--------------------", "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' Finally runs on every path, including the early Exit Sub returns inside the Try, so
            ' a result form that was created is always disposed.
            If resultForm IsNot Nothing Then
                resultForm.Dispose()
            End If
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub LayerComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Dim tmpLayer As IFeatureLayer
        Dim geoDs As IGeoDataset
        Dim fClass As IFeatureClass
        Dim tmpSpat As ISpatialReference
        Dim strSpat As String
        ' The combo text is mapped back to its layer. The feature class, read as IGeoDataset,
        ' supplies the spatial reference whose unit caption labels the distance box.
        tmpLayer = LayerLookup.returnCMBLayer(LayerComboBox.Text)

        fClass = tmpLayer.FeatureClass
        geoDs = fClass
        tmpSpat = geoDs.SpatialReference
        strSpat = NativeMethods.returnTheUnitCaptionFromSpatialReference(tmpSpat)
        Me.UnitsLabel.Text = strSpat

        ' The output label, box and button stay hidden until a layer is chosen.
        SelectLayerLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        dispEnableNext()

    End Sub

    Private Sub cmdResultShape_Click(sender As Object, e As System.EventArgs) Handles cmdResultShape.Click
        '==========================================================
        ' PURPOSE: open a file dialog box
        '==========================================================

        If LayerComboBox.SelectedIndex < 0 Then
            Dim Reply As MsgBoxResult
            Reply = MsgBox("Please select a point layer", MsgBoxStyle.OkOnly, "GeoWizards")
            Exit Sub
        Else
            Dim strFillCaption As String
            strFillCaption = "Shapefile or Geodatabase ClassName"


            ' If the dialog returns False, txtResult is cleared, and dispEnableNext then treats
            ' that as no output and disables Next.
            If AppContext.openRetSaveGWGR(strFillCaption, outputClass, Me) Then
                txtResult.Text = outputClass.fullName
            Else : txtResult.Text = String.Empty
            End If
            dispEnableNext()
        End If

    End Sub

    ''' <summary>
    ''' Both the layer choice and the output choice call this routine, so either order ends in the
    ''' right state. For example, picking the output first leaves Next disabled until a layer is
    ''' chosen, and then enables it.
    ''' </summary>
    Private Sub dispEnableNext()
        '==========================================================
        ' PURPOSE: routine used to enable next part of the wizard
        '==========================================================
        Dim str1 As String = String.Empty

        If LayerComboBox.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        WizardControl.CurrentPage.NextEnabled = True

    End Sub

    Private Sub ToleranceTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        '==============================================================
        ' PURPOSE: disVerifyInput
        '==============================================================
        Dim txtBox As System.Windows.Forms.TextBox
        Dim keyChar As Char

        txtBox = DirectCast(sender, TextBox)
        keyChar = e.KeyChar
        ' A True result from limInput marks the key as handled, so that keystroke never reaches
        ' the text box.
        e.Handled = NativeMethods.limInput(txtBox, keyChar, False)

    End Sub

    Private Sub dispEnableFinish()
        '==========================================================
        ' PURPOSE: routine used to enable the finish button of the wizard
        '==========================================================
        Dim strDigit As String
        strDigit = ""

        If ToleranceTextBox.Text = strDigit Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            WizardControl.CurrentPage.FinishEnabled = True
        End If

    End Sub
#End Region

End Class
End Namespace
