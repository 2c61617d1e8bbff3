' Builds a new line feature class from a point layer on the map, through a two-page wizard form.
' The constructor fills the layer list and sets captions for the mode held in Func. Choosing a
' layer loads its fields into the ID, order, link, Z and M lists. Two checks run after each
' control change: WizardPage2pageLogic gates the Next button and WizardPage2_Enter gates Finish.
' On Finish, the chosen fields and the output name stored in m_Wizard by the save dialog go to
' FeatureClassBuilder2.fPointsToLine, whose result is added to the focus map and reported in a
' result dialog.
Imports System.ComponentModel
Imports ESRI.ArcGIS

Namespace JalneVik
Public Class PointsToPolylinesZMWizard
    ''' <summary>
    ''' Only cmdResultShape_Click fills this, through ShowSaveDialog. Finish then reads the output
    ''' name and replace settings from it. Next stays disabled until that dialog has put a name in
    ''' txtResult, so Finish never runs before it is set.
    ''' </summary>
    Dim m_Wizard As App.AppContext.DatasetNameInfo

    'function: function to use
    Dim Func As String

    Public Sub New(ByVal sFun As String)

        ' Lets pending window messages be processed before the form's controls are built.
        System.Windows.Forms.Application.DoEvents()
        ' Required by the Windows Form Designer
        InitializeComponent()
        Func = sFun

        'list all point layers in the TOC
        Dim colLayers As New Collection
        ' The returned Collection replaces the empty one created on the line above. Its items are
        ' read 1-based in the loop below.
        colLayers = App.LayerLookup.listPointLayers(App.ResourceLoader.GetString(16459))

        ' A missing list and an empty list both show the same message, close the form and return
        ' early. In that case none of the mode captions below are set.
        If colLayers Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Return
        End If
        If colLayers.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Return
        End If

        ' VB Collections are 1-based, so the loop runs from 1 to Count, not from 0.
        For i As Integer = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers.Item(i))
        Next

        ' Each mode sets the window title, help title, page help text and the labS2 caption.
        ' FieldPage always gets the same help text as LayerPage.
        If Func = "PointsToLine" Then
            Me.Text = App.ResourceLoader.GetString(216514)
            MainWizard.HelpTitle = App.ResourceLoader.GetString(9637)
            LayerPage.HelpText = App.ResourceLoader.GetString(216567)
            FieldPage.HelpText = LayerPage.HelpText

            labS2.Text = App.ResourceLoader.GetString(216236)

        ElseIf Func = "PointsToArc" Then
            Me.Text = App.ResourceLoader.GetString(216514)
            MainWizard.HelpTitle = App.ResourceLoader.GetString(13091)
            LayerPage.HelpText = App.ResourceLoader.GetString(217083)
            FieldPage.HelpText = LayerPage.HelpText

            labS2.Text = App.ResourceLoader.GetString(217593)
        ElseIf Func = "Points to Polyline" Then
            Me.Text = App.ResourceLoader.GetString(217646)
            MainWizard.HelpTitle = App.ResourceLoader.GetString(32820)
            LayerPage.HelpText = App.ResourceLoader.GetString(217703)
            FieldPage.HelpText = LayerPage.HelpText

            labS2.Text = App.ResourceLoader.GetString(218229)

        End If

    End Sub

    ''' <summary>
    ''' Opens the same help topic per mode as MainWizard_HelpClick, so a change to one should be
    ''' made to both.
    ''' </summary>
    Private Sub PointsToPolylinesZMWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                If Func = "PointsToLine" Then
                    'PointsToLine
                    App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(216401))
                ElseIf Func = "PointsToArc" Then
                    'PointsToArc
                    App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(216440))
                ElseIf Func = "Points to Polyline" Then
                    App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(216479))
                End If
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        If Func = "PointsToLine" Then
            'PointsToLine
            App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(216401))
        ElseIf Func = "PointsToArc" Then
            'PointsToArc
            App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(216440))
        ElseIf Func = "Points to Polyline" Then
            App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.GetString(216479))
        End If
    End Sub

    ''' <summary>
    ''' Closes the wizard only when the user answers Yes. Any other answer leaves all entries as
    ''' they are.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim x As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), App.ResourceLoader.GetString(203440))
        If x = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' When the event reports FieldPage, the Finish check runs again, so the button state matches
    ''' the current field choices.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If CurrentPage Is FieldPage Then
            WizardPage2_Enter()
        End If
    End Sub

    ''' <summary>
    ''' Reads every choice from the controls, calls the builder once for the current mode, adds the
    ''' result to the focus map and reports success or failure. On success the wizard then closes.
    ''' If the replace check fails, it returns early with the form still open. Any exception is
    ''' caught and shown.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As Framework.IApplication = CType(App.AppContext.MxApplication, Framework.IApplication)
        Dim mxdoc As ArcMapUI.IMxDocument = CType(pApp.Document, ArcMapUI.IMxDocument)
        Dim map As Carto.IMap = mxdoc.FocusMap
        Dim tmpgwtitle As String

        Try
            tmpgwtitle = Me.Text

            Dim lay = cmbLay.Text
            Dim sResultName As String = m_Wizard.fullName

            ' If replacing is requested and bIsNull returns False, the wizard shows a red message
            ' and clears txtResult so the user must pick another name. It then returns without
            ' building anything, and the form stays open.
            If m_Wizard.classReplace Then
                If App.AppContext.bIsNull(m_Wizard.locationPath, m_Wizard.baseName, m_Wizard.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & m_Wizard.fullName & App.ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Return
                End If
            End If

            'Assign required parameter
            Dim sID As String = cmbID.Text
            Dim sZfield As String = String.Empty
            Dim sMfield As String = String.Empty

            ' When Z or M is checked, the builder gets either a field name or the geometry entry
            ' added in getFields when the class has Z or M.
            If ZCheckBox.Checked = True Then sZfield = cmbZ.Text
            If MCheckBox.Checked = True Then sMfield = cmbM.Text

            Dim sOrderBy As String
            ' An empty sOrderBy means no ordering field, and an empty sLinkbyAttribute means no
            ' link field. The builder gets empty strings for any option whose box is unchecked.
            If OrderCheckBox.Checked = True Then
                Dim NameExists As Boolean = True
                sOrderBy = cmbOrder.Text
            Else
                sOrderBy = ""
            End If

            Dim sLinkbyAttribute As String
            If LinkCheckBox.Checked = True Then
                sLinkbyAttribute = cmbLink.Text
            Else
                sLinkbyAttribute = ""
            End If

            Dim TimeFieldName As String = String.Empty

            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = tmpgwtitle

            ' Opens a progress entry in the catalog info. The entry is closed by the resource
            ' 54036 write on the success path, the failure path and the exception handler.
            App.DialogHelper.WriteTextToCatalogInfo(App.ResourceLoader.GetString(155480), tmpgwtitle, True)

            Dim pFC As Geodatabase.IFeatureClass = Nothing
            ' The source layer is found again by the display name shown in cmbLay, not by the
            ' selected index.
            Dim plfLayer As Carto.IFeatureLayer = App.LayerLookup.getLayerByName(lay)
            Dim pFeatureClass As Geodatabase.IFeatureClass = plfLayer.FeatureClass

            ' Every branch passes the mode to the builder as the same literal as Func. All other
            ' arguments are identical across the three calls.
            If Func = "PointsToLine" Then
                pFC = App.FeatureClassBuilder2.fPointsToLine(pFeatureClass, sResultName, sID, sOrderBy, "PointsToLine", sZfield, sMfield, sLinkbyAttribute)
            ElseIf Func = "PointsToArc" Then
                pFC = App.FeatureClassBuilder2.fPointsToLine(pFeatureClass, sResultName, sID, sOrderBy, "PointsToArc", sZfield, sMfield, sLinkbyAttribute)
            ElseIf Func = "Points to Polyline" Then
                pFC = App.FeatureClassBuilder2.fPointsToLine(pFeatureClass, sResultName, sID, sOrderBy, "Points to Polyline", sZfield, sMfield, sLinkbyAttribute)
            End If

            ' A non-Nothing class counts as success and is added to the focus map. Nothing counts
            ' as failure and shows the generic failure text, since TimeFieldName is still empty
            ' here.
            If pFC Is Nothing = False Then
                App.LayerLookup.addToMap(pFC, map)

                resultForm.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.WriteTextToCatalogInfo(App.ResourceLoader.GetString(54127), tmpgwtitle, True)
                App.DialogHelper.WriteTextToCatalogInfo(App.ResourceLoader.GetString(54036), "", False)

            Else
                If TimeFieldName = String.Empty Then
                    resultForm.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = TimeFieldName
                End If
                App.DialogHelper.WriteTextToCatalogInfo(App.ResourceLoader.GetString(54021), tmpgwtitle, True)
                App.DialogHelper.WriteTextToCatalogInfo(App.ResourceLoader.GetString(54036), "", False)
            End If

            ' Places the result dialog at the wizard's position with the same owner and shows it
            ' modally. The wizard closes only after the user dismisses it.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Owner
            resultForm.ShowDialog()
            resultForm.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            App.DialogHelper.WriteTextToCatalogInfo(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally

            ' The document and map references are shared with the host and are left for it to manage.

        End Try

    End Sub

    'Results
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Reveals the output controls and the Z/M boxes once a layer is chosen. getFields then
        ' clears and refills every field list, which drops any earlier Z or M selection. Because
        ' of that, the Next check runs again right after.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ZCheckBox.Visible = True
        MCheckBox.Visible = True

        getFields(cmbLay.Text)
        WizardPage2pageLogic()
    End Sub

    ''' <summary>
    ''' Refuses to open the save dialog until a layer is selected. If the dialog is cancelled,
    ''' txtResult is cleared, which disables Next in the check that follows.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim sTitle As String
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Return
        Else
            sTitle = App.ResourceLoader.GetString(203880)
            If App.AppContext.ShowSaveDialog(sTitle, m_Wizard, Me) Then
                txtResult.Text = m_Wizard.fullName
            Else
                txtResult.Text = String.Empty
            End If
        End If
        '
        WizardPage2pageLogic()
    End Sub

    'LayerPage logic
    Private Sub WizardPage2pageLogic()
        ' Next is enabled only when a layer is selected, an output name is set, and every checked
        ' Z or M box has a selection. For example, with Z checked but no Z entry chosen, Next
        ' stays disabled even if everything else is set.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If ZCheckBox.Checked = True Then
            If cmbZ.SelectedIndex < 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If
        If MCheckBox.Checked = True Then
            If cmbM.SelectedIndex < 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub


    ''' <summary>
    ''' Finish is enabled only when an ID field is chosen and every checked order or link box has a
    ''' selection. The button changed is the one on MainWizard.CurrentPage, whichever page that is
    ''' when this runs.
    ''' </summary>
    Private Sub WizardPage2_Enter()
        Dim FieldString As String = String.Empty

        If cmbID.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        ElseIf OrderCheckBox.Checked = True Then
            If cmbOrder.SelectedIndex < 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If


        If LinkCheckBox.Checked = True Then
            If cmbLink.SelectedIndex < 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Refills all five field lists from the named layer's feature class. Each list is cleared
    ''' first, so calling it again for another layer never mixes fields from two layers.
    ''' </summary>
    Private Sub getFields(ByVal sLayer As String)
        Dim pField As Geodatabase.IField = Nothing

        Dim pFLayer As Carto.IFeatureLayer = App.LayerLookup.getLayerByName(sLayer)
        Dim pFeatureClass As Geodatabase.IFeatureClass = pFLayer.FeatureClass
        Dim pFields As Geodatabase.IFields
        Dim pFN As Integer
        ' list all fields
        pFields = pFeatureClass.Fields
        Try
            cmbID.Items.Clear()
            cmbOrder.Items.Clear()
            cmbLink.Items.Clear()
            cmbZ.Items.Clear()
            cmbM.Items.Clear()

            ' When the class has Z, the resource 84061 entry is added before any field names, so
            ' it sits at index 0 of cmbZ. The same holds for M in cmbM.
            If App.NativeMethods.hasZ(pFeatureClass) = True Then
                cmbZ.Items.Add(App.ResourceLoader.GetString(84061))
            End If
            If App.NativeMethods.hasM(pFeatureClass) = True Then
                cmbM.Items.Add(App.ResourceLoader.GetString(84061))
            End If

            For pFN = 0 To (pFields.FieldCount - 1)
                pField = pFields.Field(pFN)
                ' This relies on the esriFieldType order. SmallInteger, Integer, Single and Double
                ' come before String, so numeric fields go into all five lists. String fields go
                ' only into the ID, order and link lists. Date, OID, geometry and later types
                ' appear in no list, so for example the OID field is never offered.
                If pField.Type < Geodatabase.esriFieldType.esriFieldTypeString Then
                    cmbID.Items.Add(pField.Name)
                    cmbOrder.Items.Add(pField.Name)
                    cmbLink.Items.Add(pField.Name)
                    cmbZ.Items.Add(pField.Name)
                    cmbM.Items.Add(pField.Name)
                ElseIf pField.Type = Geodatabase.esriFieldType.esriFieldTypeString Then
                    cmbID.Items.Add(pField.Name)
                    cmbOrder.Items.Add(pField.Name)
                    cmbLink.Items.Add(pField.Name)
                End If
            Next pFN

        Catch
        Finally
            ' Releases the COM references taken in this method, whether or not the listing
            ' finished. pField holds only the last field read.
            App.NativeMethods.ReleaseCOM(pFLayer)
            App.NativeMethods.ReleaseCOM(pFeatureClass)
            App.NativeMethods.ReleaseCOM(pFields)
            App.NativeMethods.ReleaseCOM(pField)
        End Try
    End Sub


    ''' <summary>
    ''' Any change to a field page control runs the Finish check again.
    ''' </summary>
    Private Sub cmbID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbID.SelectedIndexChanged
        WizardPage2_Enter()
    End Sub

    ''' <summary>
    ''' Unchecking the box hides the order list and removes its selection requirement from the
    ''' Finish check.
    ''' </summary>
    Private Sub OrderCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrderCheckBox.CheckedChanged
        If OrderCheckBox.Checked = True Then
            labOrder.Visible = True
            cmbOrder.Visible = True
        Else
            labOrder.Visible = False
            cmbOrder.Visible = False
        End If
        WizardPage2_Enter()
    End Sub

    ''' <summary>
    ''' Works the same way as the order box, but for the link list.
    ''' </summary>
    Private Sub LinkCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkCheckBox.CheckedChanged
        If LinkCheckBox.Checked = True Then
            labLink.Visible = True
            cmbLink.Visible = True
        Else
            labLink.Visible = False
            cmbLink.Visible = False
        End If
        WizardPage2_Enter()
    End Sub

    Private Sub cmbOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrder.SelectedIndexChanged
        WizardPage2_Enter()
    End Sub

    Private Sub cmbLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLink.SelectedIndexChanged
        WizardPage2_Enter()
    End Sub

    ''' <summary>
    ''' The Z and M boxes belong to the layer page, so they run the Next check rather than the
    ''' Finish check.
    ''' </summary>
    Private Sub ZCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZCheckBox.CheckedChanged
        If ZCheckBox.Checked = True Then
            labZ.Visible = True
            cmbZ.Visible = True
        Else
            labZ.Visible = False
            cmbZ.Visible = False
        End If
        WizardPage2pageLogic()
    End Sub

    Private Sub MCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MCheckBox.CheckedChanged
        If MCheckBox.Checked = True Then
            labM.Visible = True
            cmbM.Visible = True
        Else
            labM.Visible = False
            cmbM.Visible = False
        End If
        WizardPage2pageLogic()
    End Sub

    ''' <summary>
    ''' Choosing a Z or M entry can satisfy the last Next requirement, so the check runs again here.
    ''' </summary>
    Private Sub cmbZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        WizardPage2pageLogic()
    End Sub

    Private Sub cmbM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbM.SelectedIndexChanged
        WizardPage2pageLogic()
    End Sub
End Class
End Namespace
