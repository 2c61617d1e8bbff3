' A wizard lets the user pick a line layer from the focused map, name an output dataset, and then
' builds a new feature class from that layer with FeatureClassBuilder.CreateRenodeFromObjWithAttr
' and adds it to the map. The constructor fills the layer list and closes the form when there are
' no line layers. Choosing a layer and a save target fills buffFConfig and txtResult, and
' chkResultShape enables Finish only when both are present. FinishClickProc then runs the lock,
' existence and size checks in order, creates the output, shows a ResultLogoForm report and closes
' the wizard.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports App
Imports App.ResourceLoader

Namespace JalneVik
Public Class RenodeWizard
    ''' <summary>
    ''' Filled only by getSFileName in cmdResultShape_Click and read in FinishClickProc. Finish
    ''' stays disabled until that dialog has succeeded and put fullName into txtResult.
    ''' </summary>
    Private buffFConfig As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        'INITIALIZE COMPONENTS
        Me.InitializeComponent()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'EVENT HANDLERS AND INITIAL SETTINGS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'WizardPage 1: SELECT LINE LAYER
        Dim lineLayers As New Collection
        Dim layKind As String = "Line"
        lineLayers = LayerLookup.GetLineLayers(layKind)
        ' A Nothing result and an empty collection give the same message and close the form before
        ' the combo is filled.
        If lineLayers Is Nothing Then
            Dim rez As MsgBoxResult = MsgBox(Message(728), MsgBoxStyle.OkOnly, Message(729))
            Me.Close()
            Exit Sub
        ElseIf lineLayers.Count = 0 Then
            MsgBox(Message(728), MsgBoxStyle.OkOnly, Message(729))
            Me.Close()
            Exit Sub
        End If
        ' A VB Collection is 1-based, so the loop runs from 1 through Count.
        For i As Integer = 1 To lineLayers.Count
            Dim idx As Integer = cmbLay.Items.Add(lineLayers.Item(i))
        Next
        ''''''''''''''''''''''''''''''''''''''''''''''
        Me.ResultPage.HelpText = "<P>This command coverts a regular line shape into a geometric network edge-featu" & _
            "re layer. T" & _
            "he geometric network data set must be in the same feature dataset as the line sh" & _
            "ape.</P>"
    End Sub
    ''' <summary>
    ''' F1 opens the same help topic, Message(727), as the wizard's Help button.
    ''' </summary>
    Private Sub KeyDownFunc(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                Dim intPtr As System.IntPtr = Me.Handle
                Dim HTML As Integer = intPtr.ToInt32
                HelpNative.HTMLHelp(HTML, Message(727))
                Exit Sub
        End Select
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''
    Private Sub CancelClickProc() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the form. No leaves the wizard open with its current
        ' selections.
        Dim rez As MsgBoxResult = MsgBox(Message(531), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Message(532))
        If rez = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        End If
    End Sub '
    Private Sub HelpClickProc() Handles MainWizard.HelpClick
        Dim intPtr As System.IntPtr = Me.Handle
        Dim HTML As Integer = intPtr.ToInt32
        HelpNative.HTMLHelp(HTML, Message(727))
    End Sub '
    Private Sub OnMoveNextProc(ByVal pPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        'nothing by now
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''
    Private Sub FinishClickProc() Handles MainWizard.FinishClick
        ''''''''''''''''''''''''''''''''''''''''''''''
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pApp As IApplication = App.AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Try
            Dim savTit As String = Me.Text
            Dim curLayName As String = cmbLay.Text
            Dim outName As String = buffFConfig.fullName
            ' When an existing class is being replaced, checkTmp must succeed first. On failure
            ' the error is shown in red and txtResult is cleared, so chkResultShape disables
            ' Finish and the user has to choose another target.
            If buffFConfig.classReplace = True Then 'check for locks
                Dim crz0 As Boolean = App.AppContext.checkTmp(buffFConfig.locationPath, buffFConfig.baseName, buffFConfig.locationCategory)
                If crz0 = False Then
                    Me.MainWizard.labDescription.Text = Message(326) & buffFConfig.fullName & Message(418)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    chkResultShape()
                    Exit Sub
                End If
            End If
            ''''''''''''''''''''''''''''''
            Dim targetFC_Name As String = String.Empty
            Dim frmRpt As ResultLogoForm
            'processing...
            frmRpt = New ResultLogoForm
            frmRpt.Text = savTit
            Dim outFC As IFeatureClass = Nothing
            Dim pLayer As IFeatureLayer = LayerLookup.GetFeatureLayer(curLayName)
            Dim pInFCvx As IFeatureClass = pLayer.FeatureClass
            ' When featClassExists returns False, the report shows whatever targetFC_Name holds
            ' after the call, and the wizard closes without creating anything.
            If KeyTable.featClassExists(pInFCvx, targetFC_Name, Nothing) = False Then
                frmRpt.ResultLabel.Text = targetFC_Name
                frmRpt.StartPosition = FormStartPosition.Manual
                ' This early report is offset 20 pixels up and left of the wizard, while the
                ' normal report later sits exactly at the wizard's position.
                frmRpt.Left = Me.Left - 20
                frmRpt.Top = Me.Top - 20
                frmRpt.Owner = Me.Owner
                Dim dlgRez As DialogResult = frmRpt.ShowDialog()
                frmRpt.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            Dim msaccessYY As String = Message(259)
            Dim addmAccess As Boolean = True
            DialogHelper.updateProgWind(msaccessYY, savTit, addmAccess)
            ' The input's total feature count (query filter Nothing) is passed with 100 to
            ' LimitCode. When IsWithinLimit rejects it, the progress window is updated twice and
            ' the wizard closes.
            Dim condFL As Boolean = KeyTable.IsWithinLimit(KeyTable.LimitCode(100, pInFCvx.FeatureCount(Nothing)))
            If condFL = False Then
                Dim z0 As Boolean = NativeMethods.frmIsOpen(savTit)
                msaccessYY = Message(334)
                addmAccess = True
                Dim confuz As Boolean = DialogHelper.updateProgWind(msaccessYY, savTit, addmAccess)
                DialogHelper.updateProgWind(Message(324), "", False)
                frmRpt.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            '''''''''''''''''''''''''''''''''''''''''''
            Dim msgx As String
            Dim bAdded As Boolean
            ' A Nothing result means creation failed. The report label then explains that instead
            ' of confirming success.
            outFC = FeatureClassBuilder.CreateRenodeFromObjWithAttr(pInFCvx, outName)
            If Not outFC Is Nothing Then
                ' The new class is added to the focused map before the success text and progress
                ' updates.
                LayerLookup.AddLayerToMap(outFC, pMap)
                frmRpt.ResultLabel.Text = Message(304)
                msgx = Message(303)
                addmAccess = True
                bAdded = DialogHelper.updateProgWind(msgx, savTit, addmAccess)
                msgx = Message(324)
                addmAccess = False
                ' Every exit that has shown progress, including the Catch block, ends with the
                ' Message(324) call using an empty title and False.
                bAdded = DialogHelper.updateProgWind(msgx, "", addmAccess)
            Else
                ' targetFC_Name is only reached here after featClassExists returned True. If it is
                ' still empty, the generic Message(740) text is shown.
                If targetFC_Name = String.Empty Then
                    frmRpt.ResultLabel.Text = Message(740)
                Else
                    frmRpt.ResultLabel.Text = targetFC_Name
                End If
                msgx = Message(303)
                addmAccess = True
                bAdded = DialogHelper.updateProgWind(msgx, savTit, addmAccess)
                msgx = Message(324)
                addmAccess = False
                bAdded = DialogHelper.updateProgWind(msgx, "", addmAccess)
            End If
            frmRpt.StartPosition = FormStartPosition.Manual
            frmRpt.Left = Me.Left
            frmRpt.Top = Me.Top
            frmRpt.Owner = Me.Owner
            Dim finRez As DialogResult = frmRpt.ShowDialog()
            frmRpt.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        Catch ex As Exception
            ' After an exception the wizard stays open, so the user can change inputs and press
            ' Finish again.
            DialogHelper.updateProgWind(Message(324), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
        Exit Sub
    End Sub
    ' ''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''
    Private Sub cmbLay_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'PROCESS LINE LAYER NAME
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ' Showing the output controls alone does not enable Finish. chkResultShape still needs a
        ' non-empty txtResult.
        chkResultShape()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'get the file name for the resulting renode
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(Message(430), MsgBoxStyle.OkOnly, Message(148))
            Exit Sub
        End If
        Dim dialogTitle As String = Message(326)
        Dim ownerForm As System.Windows.Forms.Form = Me
        ' A cancelled or failed save dialog empties txtResult, which disables Finish even if an
        ' earlier name had been chosen.
        If App.AppContext.getSFileName(dialogTitle, buffFConfig, ownerForm) = True Then
            txtResult.Text = buffFConfig.fullName
        Else
            txtResult.Text = String.Empty
        End If
        chkResultShape()
    End Sub
    ''' <summary>
    ''' Both conditions must hold. For example, SelectedIndex 0 with txtResult empty gives False,
    ''' and only SelectedIndex 0 together with a chosen path gives True. The check is applied to
    ''' whichever page is current.
    ''' </summary>
    Private Sub chkResultShape()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub '
End Class
End Namespace
