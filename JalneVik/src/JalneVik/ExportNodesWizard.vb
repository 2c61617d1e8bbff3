' A two-page wizard form that exports the nodes of a chosen network layer into a new feature class
' and adds that class to the focus map. The constructor fills the layer list from
' LayerLookup.GetLayers("Network"). Picking a layer fills the identifier field list, and picking
' an output stores m_outputFC; CheckStatus enables Next only when both are set. On the target page
' the node-type check boxes gate Finish through CheckStatus_ExportNode. Finish validates the
' output, runs FeatureClassBuilder.CreateExportNodes, adds the result to the map and reports the
' outcome in a ResultLogoForm dialog and through status messages.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
Public Class ExportNodesWizard

    ''' <summary>
    ''' Output dataset description filled by ftgOtherFeatureClass in cmdResultShape_Click; Finish
    ''' reads its fullName, classReplace and location members.
    ''' </summary>
    Private m_outputFC As AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        'Set layer list
        Dim coll As Collection = New Collection
        ' The empty Collection created above is replaced here; a Nothing result and an empty
        ' collection are both treated as no network layer, showing the message and closing the
        ' form.
        coll = LayerLookup.GetLayers("Network")
        If coll Is Nothing Then
            Dim resp1 As MsgBoxResult = MsgBox(JalneVik.LangRes119.LayRouteMissing, MsgBoxStyle.OkOnly, JalneVik.LangRes119.title_ExportNodes)
            Me.Close()

            Exit Sub
        End If
        If coll.Count = 0 Then
            Dim resp1 As MsgBoxResult = MsgBox(JalneVik.LangRes119.LayRouteMissing, MsgBoxStyle.OkOnly, JalneVik.LangRes119.title_ExportNodes)
            Me.Close()

            Exit Sub
        End If

        ' A VB Collection is indexed from 1, hence 1 To Count.
        For i As Integer = 1 To coll.Count
            LayerCombo.Items.Add(coll(i))
        Next

        SourcePage.HelpText = JalneVik.LangRes119.PageSummary
        ' Both pages share one help text, which CheckStatus_ExportNode copies back into the
        ' description label once at least one node type is checked.
        TargetPage.HelpText = SourcePage.HelpText

    End Sub
    Private Sub LetUserF1ToHelp(ByVal sender As Object, _
      ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' 112 is the key code of F1; any other key is ignored.
        If e.KeyCode <> 112 Then Exit Sub
        HelpNative.HtmlHelp(Me.Handle.ToInt32, JalneVik.LangRes119.HelpFileName & "::/HTML/UserInterface.htm")
    End Sub
    Private Sub wizard1_HelpClick() Handles MainWizard.HelpClick
        HelpNative.HtmlHelp(Me.Handle.ToInt32, JalneVik.LangRes119.HelpFileName & "::/HTML/UserInterface.htm")
    End Sub
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim resp As MsgBoxResult = MsgBox(JalneVik.LangRes119.MsgDlgCancel, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, JalneVik.LangRes119.MsgDlgCancelTitle)
        If resp = MsgBoxResult.Yes Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Leaving the target page re-runs the check-box validation, so the Finish state and
    ''' description match the current boxes.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If (currentPage Is TargetPage) Then
            CheckStatus_ExportNode()
        End If
    End Sub
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = AppContext.MxApplication
        Dim pMXDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMXDoc.FocusMap
        ' An error inside the Try is shown in a message.
        Try
            Dim wiz_header As String = Me.Text
            Dim clsname As String = LayerCombo.Text
            Dim savename As String = m_outputFC.fullName
            'check feature class
            If m_outputFC.classReplace = True Then
                ' When an existing class is to be replaced and IsFeatureClassOpen returns False,
                ' nothing is exported: a red message is shown and the output text is cleared.
                If AppContext.IsFeatureClassOpen(m_outputFC.locationPath, m_outputFC.baseName, m_outputFC.locationCategory) = False Then
                    MainWizard.labDescription.Text = JalneVik.LangRes119.OutputFCOpen & m_outputFC.fullName & JalneVik.LangRes119.OutputFCOpen2
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim dangling As Boolean = False
            Dim pseudo As Boolean = False
            Dim regular As Boolean = False
            ' AllCheck overrides the individual boxes; otherwise each flag copies its own box.
            If AllCheck.Checked = True Then
                dangling = True
                pseudo = True
                regular = True
            Else
                If DanglingCheck.Checked = True Then
                    dangling = True
                Else
                    dangling = False
                End If
                If PseudoCheck.Checked = True Then
                    pseudo = True
                Else
                    pseudo = False
                End If
                If RegularCheck.Checked = True Then
                    regular = True
                Else
                    regular = False
                End If
            End If
            ' The selected identifier field name is passed to CreateExportNodes.
            Dim identifier As String = FieldCombo.Items(FieldCombo.SelectedIndex).ToString
            Dim ext_prop As String = String.Empty
            Dim win_prog As New ResultLogoForm
            win_prog.Text = wiz_header

            Dim outputFC As IFeatureClass = Nothing
            Dim theID As IFeatureLayer = LayerLookup.GetLayer(clsname)
            Dim selFC As IFeatureClass = theID.FeatureClass
            ' ext_prop is passed into ExistExtProp; when the check fails its text becomes the
            ' result label, the dialog is shown offset 20 pixels up and left of the wizard, and
            ' the wizard closes without exporting.
            If KeyTable.ExistExtProp(selFC, ext_prop, Nothing) = False Then
                win_prog.ResultLabel.Text = ext_prop
                win_prog.StartPosition = FormStartPosition.Manual
                win_prog.Left = Me.Left - 20
                win_prog.Top = Me.Top - 20
                win_prog.Owner = Me.Owner
                Dim resdlg As DialogResult = win_prog.ShowDialog
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            Dim str_En As String = JalneVik.LangRes119.Start
            Dim abord As Boolean = True
            ' Status writes come in pairs: a message with the wizard title and abord True, then OK
            ' with an empty title and abord False.
            Dim iret As Boolean = DialogHelper.WriteToStatus(str_En, wiz_header, abord)
            ' The feature count is multiplied by 100 before the size check, so 2,500 features are
            ' checked as 250,000; on False the status shows Aborted, then OK, and the wizard
            ' closes without creating output.
            If KeyTable.IsNumberNodeOut(KeyTable.MultiplyLong(100, selFC.FeatureCount(Nothing))) = False Then
                Dim test123 As Boolean = NativeMethods.IsFCinTOC(wiz_header)
                str_En = JalneVik.LangRes119.Aborted
                abord = True
                iret = DialogHelper.WriteToStatus(str_En, wiz_header, abord)
                iret = DialogHelper.WriteToStatus(JalneVik.LangRes119.OK, "", False)
                win_prog.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' A Nothing result means no class was created; the label then shows ext_prop if it
            ' holds text, else the NoOutput text.
            outputFC = FeatureClassBuilder.CreateExportNodes(selFC, savename, dangling, pseudo, regular, identifier)
            If Not outputFC Is Nothing Then
                LayerLookup.MapAddFeatureLayer(outputFC, pMap)
                win_prog.ResultLabel.Text = JalneVik.LangRes119.Done
                str_En = JalneVik.LangRes119.Done
                abord = True
                iret = DialogHelper.WriteToStatus(str_En, wiz_header, abord)
                str_En = JalneVik.LangRes119.OK
                abord = False
                iret = DialogHelper.WriteToStatus(str_En, "", abord)
            Else
                If ext_prop = String.Empty Then
                    win_prog.ResultLabel.Text = JalneVik.LangRes119.NoOutput
                Else
                    win_prog.ResultLabel.Text = ext_prop
                End If
                str_En = JalneVik.LangRes119.OK
                abord = True
                iret = DialogHelper.WriteToStatus(str_En, wiz_header, abord)
                str_En = JalneVik.LangRes119.OK
                abord = False
                iret = DialogHelper.WriteToStatus(str_En, "", abord)
            End If


            ' The final result dialog sits at the wizard's own position and is owned by the
            ' wizard's owner; the wizard closes after the dialog is dismissed.
            win_prog.StartPosition = FormStartPosition.Manual
            win_prog.Left = Me.Left
            win_prog.Top = Me.Top
            win_prog.Owner = Me.Owner
            Dim resdlg1 As DialogResult = win_prog.ShowDialog
            Me.Close()
            Me.Finalize()

        Catch ex As System.Exception
            ' Any exception resets the status to OK before the message is shown, and the wizard
            ' stays open.
            DialogHelper.WriteToStatus(JalneVik.LangRes119.OK, "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, JalneVik.LangRes119.title_ExportNodes)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.

        End Try

    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the output controls, reloads that layer's fields and re-evaluates
    ''' Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerCombo.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        ResultPromptLabel.Visible = True
        SetLayFields(LayerCombo.Text)
        CheckStatus()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can be chosen only after a layer is selected.
        If (LayerCombo.SelectedIndex < 0) Then
            Dim resp As MsgBoxResult = MsgBox(JalneVik.LangRes119.MsgSelectLayerClass, MsgBoxStyle.OkOnly, JalneVik.LangRes119.t3)
            Exit Sub
        End If
        Dim DefaultName As String = JalneVik.LangRes119.LegExportNodes
        ' ftgOtherFeatureClass fills m_outputFC and returns True when the user picks an output;
        ' otherwise the text is cleared so CheckStatus disables Next.
        If AppContext.ftgOtherFeatureClass(DefaultName, m_outputFC, Me) Then
            txtResult.Text = m_outputFC.fullName
        Else
            txtResult.Text = String.Empty
        End If

        CheckStatus()

    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is shown.
    ''' </summary>
    Private Sub CheckStatus()
        If LayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If

    End Sub

    ''' <summary>
    ''' Checking All ticks all three types; unchecking it leaves the individual boxes unchanged.
    ''' </summary>
    Private Sub chkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllCheck.Click
        If AllCheck.Checked = True Then
            DanglingCheck.Checked = True
            PseudoCheck.Checked = True
            RegularCheck.Checked = True
        End If
        CheckStatus_ExportNode()
    End Sub

    ''' <summary>
    ''' Shared by the three type boxes; clearing any one clears All, and checking the last unchecked
    ''' one sets All, keeping All equal to all three being checked.
    ''' </summary>
    Private Sub chkDangling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DanglingCheck.Click, PseudoCheck.Click, RegularCheck.Click
        ' sender is read late-bound as a CheckBox here.
        If Not sender.Checked Then
            AllCheck.Checked = False
        Else
            If DanglingCheck.Checked And PseudoCheck.Checked And RegularCheck.Checked Then

                AllCheck.Checked = True
            End If
        End If
        CheckStatus_ExportNode()
    End Sub

    Private Sub CheckStatus_ExportNode()
        ' With no type checked there is nothing to export, so Finish is disabled and a red message
        ' explains why.
        If DanglingCheck.Checked = False And PseudoCheck.Checked = False And RegularCheck.Checked = False Then
            MainWizard.labDescription.Text = JalneVik.LangRes119.PageErrorTolerance
            MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds the identifier list from the chosen layer's fields, leaving out blob, geometry and
    ''' date fields.
    ''' </summary>
    Private Sub SetLayFields(ByVal lay As String)
        Dim pFeatCls As IFeatureLayer
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        pFeatCls = LayerLookup.GetLayer(lay)
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFeatCls.FeatureClass.Fields

        FieldCombo.Items.Clear()
        For lngPos As Integer = 0 To pFields.FieldCount - 1
            pField = pFields.Field(lngPos)
            If pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob _
            And pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry _
             And pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate Then
                FieldCombo.Items.Add(pField.Name)
            End If
            ' The object ID field is kept in the list and is set as the default identifier text.
            If pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
                FieldCombo.Text = pField.Name
            End If
        Next
    End Sub

End Class
End Namespace
