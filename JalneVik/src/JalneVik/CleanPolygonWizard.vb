Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
''' <summary>
''' Three-page wizard: page 1 picks the input layer and output class, page 2 the simplify distance,
''' page 3 whether overlap boundaries go to a separate class.
''' </summary>
Public Class CleanPolygonWizard


    Private m_ShapeFile As String
    ''' <summary>
    ''' Last tolerance computed for the selected layer.
    ''' </summary>
    Private m_Fuzzy As Double
    Private m_shapeClass As AppContext.DatasetNameInfo
    Private m_shapeClassOvl As AppContext.DatasetNameInfo

    Public Sub New()

        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As Collection = New Collection
        ' The returned collection replaces the new one. Both Nothing and an empty list end in the
        ' same message and Close.
        colLayers = LayerLookup.GetLayerList(ResourceLoader.GetString(9171))
        Dim iCount As Integer

        If colLayers Is Nothing Then
            Dim retValue As MsgBoxResult
            retValue = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
        Else
            iCount = colLayers.Count
            ' Collection indexes start at 1.
            For i = 1 To iCount
                cmbLay.Items.Add(colLayers(i))
            Next

            WizardPage1.HelpText = ResourceLoader.GetString(277384)
            WizardPage2.HelpText = ResourceLoader.GetString(277491)
            WizardPage3.HelpText = ResourceLoader.GetString(277384)
        End If

    End Sub

#Region "Windows form handlers"
    Private Sub CleanPolygonWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Handles F1 key
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, "Clean_Polygon_Wizard.htm")
        End Select

    End Sub

    Private Sub Wizard_HelpClick() Handles Wizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, "Clean_Polygon_Wizard.htm")
    End Sub

    ''' <summary>
    ''' Asks for confirmation; answering No keeps the wizard open.
    ''' </summary>
    Private Sub Wizard_CancelClick() Handles Wizard.CancelClick

        Dim retValue As Microsoft.VisualBasic.MsgBoxResult
        Dim resp As Boolean

        retValue = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
        resp = retValue = MsgBoxResult.Yes
        If resp = False Then


            Exit Sub
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Re-runs validation for pages 2 and 3 so their buttons match the current values.
    ''' </summary>
    Private Sub Wizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard.OnMoveNext

        If page Is WizardPage2 Then
            ValidateNextButton2()


        ElseIf page Is WizardPage3 Then
            ValidateNextButton3()

        End If
    End Sub

    ''' <summary>
    ''' Runs the clean. If a class marked for replacement no longer exists, it shows a red message
    ''' and leaves the wizard open. After validation fails, the limit is exceeded or the run
    ''' completes, it closes the wizard.
    ''' </summary>
    Private Sub Wizard_FinishClick() Handles Wizard.FinishClick

        Dim pApp As IApplication
        pApp = CType(AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument
        pMxDoc = CType(pApp.Document, IMxDocument)
        Dim pmap As IMap
        pmap = pMxDoc.FocusMap
        Dim blnDeleteOvl As Boolean
        Dim blnLimitShown As Boolean

        Try

            Dim myForm As String
            myForm = Me.Text

            ' Extract the themes from the combo boxes
            Dim newtheme As String
            newtheme = cmbLay.Text

            Dim outFC As String
            outFC = m_shapeClass.fullName

            ' check if need to overwrite existing class
            If m_shapeClass.classReplace Then

                ' check if feature class exists
                If Not AppContext.FileExists(m_shapeClass.locationPath, m_shapeClass.baseName, m_shapeClass.locationCategory) Then
                    Me.Wizard.labDescription.Text = ResourceLoader.GetString(203465) & m_shapeClass.fullName & ResourceLoader.GetString(203500)
                    Me.Wizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Try

                End If

            End If

            Dim fuzzyTol As Double
            ' CDbl parses using the current culture. Text it cannot parse raises an exception,
            ' which ends the Try in the Catch, where its message is shown.
            fuzzyTol = CDbl(FuzzyTextBox.Text)

            Dim overlaps As Boolean
            Dim overlapFC As String
            If OverlapsCheckBox.Checked Then
                overlaps = True
                overlapFC = m_shapeClassOvl.fullName

                ' check if need to overwrite existing class
                If m_shapeClassOvl.classReplace Then

                    ' check if feature class exists
                    If Not AppContext.FileExists(m_shapeClassOvl.locationPath, m_shapeClassOvl.baseName, m_shapeClassOvl.locationCategory) Then
                        Me.Wizard.labDescription.Text = ResourceLoader.GetString(203465) & m_shapeClassOvl.fullName & ResourceLoader.GetString(203500)
                        Me.Wizard.labDescription.ForeColor = Color.Red
                        Me.txtResult.Text = ""
                        Exit Try

                    End If

                End If

            Else
                overlaps = False
                overlapFC = ""

            End If

            blnDeleteOvl = UpdateApCheckBox.Checked

            Dim sStepMessage As String
            sStepMessage = String.Empty
            Dim dlg As ResultLogoForm
            dlg = New ResultLogoForm
            dlg.Text = myForm
            Dim pFC_Result As IFeatureClass = Nothing
            Dim pFLayer As IFeatureLayer = LayerLookup.GetLayerByName(newtheme)
            Dim pFC As IFeatureClass = pFLayer.FeatureClass
            Dim pFC_Ovl As IFeatureClass = Nothing

            ' On failure, the message dialog opens 20 pixels up and left of the wizard, and the
            ' wizard closes.
            If KeyTable.ValidateFeatureClass(pFC, sStepMessage, Nothing) <> True Then
                dlg.ResultLabel.Text = sStepMessage
                dlg.StartPosition = Windows.Forms.FormStartPosition.Manual
                dlg.Left = Me.Left - 20
                dlg.Top = Me.Top - 20
                dlg.Owner = Me.Owner
                Dim Response As DialogResult
                Response = dlg.ShowDialog()
                dlg.Dispose()

                Me.Close()
                Me.Finalize()
                Exit Try
            End If

            DialogHelper.WriteLogfile(ResourceLoader.GetString(155480), myForm, True)

            ' A Nothing filter counts every feature in the input class. If the limit check fails,
            ' the run is logged and the wizard closes without cleaning.
            If Not KeyTable.IsWithinLimit(KeyTable.ComputeLimit(100, pFC.FeatureCount(Nothing))) Then
                blnLimitShown = NativeMethods.ShowLimitNotice(myForm)
                DialogHelper.WriteLogfile(ResourceLoader.GetString(54127), myForm, True)
                DialogHelper.WriteLogfile(ResourceLoader.GetString(54036), "", False)
                dlg.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Try
            End If

            ' pFC_Ovl is only read after this call when overlaps is True. overlapFC is empty when
            ' overlaps are not captured.
            pFC_Result = PolygonGeneralizer.CleanPolygon(pFC, outFC, ResourceLoader.GetString(58129), fuzzyTol, _
                                                         ResourceLoader.GetString(54199), True, overlaps, overlapFC, _
                                                         pFC_Ovl)
            If pFC_Result IsNot Nothing Then

                LayerLookup.AddFeatureClassToMap(pFC_Result, pmap)
                If overlaps Then
                    If pFC_Ovl IsNot Nothing Then
                        LayerLookup.AddFeatureClassToMap(pFC_Ovl, pmap)
                    End If
                End If

                dlg.ResultLabel.Text = "Processing complete."
                DialogHelper.WriteLogfile(ResourceLoader.GetString(54127), myForm, True)
                DialogHelper.WriteLogfile(ResourceLoader.GetString(54036), "", False)

            Else

                ' Falls back to a generic failure text when no step message was set.
                If sStepMessage = String.Empty Then
                    dlg.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    dlg.ResultLabel.Text = sStepMessage
                End If
                DialogHelper.WriteLogfile(ResourceLoader.GetString(54021), myForm, True)
                DialogHelper.WriteLogfile(ResourceLoader.GetString(54036), "", False)

            End If

            dlg.StartPosition = Windows.Forms.FormStartPosition.Manual
            dlg.Left = Me.Left
            dlg.Top = Me.Top
            dlg.Owner = Me.Owner
            Dim dRes2 As Windows.Forms.DialogResult
            dRes2 = dlg.ShowDialog()
            dlg.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

#End Region

#Region "Wizard page handlers"
    ''' <summary>
    ''' Choosing a layer reveals the output controls and resets the tolerance to that layer's
    ''' rounded value. This overwrites any value the user typed earlier.
    ''' </summary>
    Private Sub SetInputShapefile(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        ' COMMON CODE TO WIZARDS

        Dim pFeatLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        pFeatLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        pFC = pFeatLayer.FeatureClass
        m_Fuzzy = NativeMethods.RoundFuzzyTolerance(pFC)
        FuzzyTextBox.Text = m_Fuzzy.ToString(ResourceLoader.GetString(227366))
        Dim IGeo As IGeoDataset
        IGeo = CType(pFC, IGeoDataset)
        Dim SR As ISpatialReference2
        SR = CType(IGeo.SpatialReference, ISpatialReference2)

        ' The units label follows the input class's spatial reference, not the map's.
        FuzzyUnitsLabel.Text = NativeMethods.GetMapUnits(SR)

        ValidateNextButton()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        If cmbLay.SelectedIndex >= 0 Then

            Dim strDefaultFullClassName As String
            strDefaultFullClassName = ResourceLoader.GetString(203880)
            If AppContext.GetClassName(strDefaultFullClassName, m_shapeClass, Me) = True Then
                txtResult.Text = m_shapeClass.fullName

            Else
                txtResult.Text = String.Empty
            End If

            ValidateNextButton()

        Else

            Dim retValue As Microsoft.VisualBasic.MsgBoxResult
            retValue = MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))

        End If

    End Sub

    ''' <summary>
    ''' Next on page 1 needs both an input layer and an output class name.
    ''' </summary>
    Private Sub ValidateNextButton()

        ' COMMON CODE TO WIZARDS
        ' you can add a class name to the text box or select a layer from the combo box first
        ' validate that we got a shapefile all you need to check is that you don't get errors
        ' in the text box or no name was added

        If cmbLay.SelectedIndex < 0 Then

            ' an input layer has not be selected yet
            Me.Wizard.CurrentPage.NextEnabled = False

        ElseIf txtResult.Text = String.Empty Then

            ' no result file has been selected yet
            Me.Wizard.CurrentPage.NextEnabled = False

        Else

            ' all set proceed
            Me.Wizard.CurrentPage.NextEnabled = True

        End If

    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the typed character.
    ''' </summary>
    Private Sub FuzzyTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FuzzyTextBox.KeyPress
        e.Handled = NativeMethods.ValidDouble(CType(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    Private Sub FuzzyTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuzzyTextBox.TextChanged
        ' Need to enable the Next button here because of the logic that enable the next button when the
        ' user clicks on the reset button. If not enabled here, then the logic fails when it tried to
        ' disable the next button on a reset click.
        ValidateNextButton2()


    End Sub

    ''' <summary>
    ''' Restores the tolerance computed from the selected layer. The TextChanged handler then
    ''' revalidates.
    ''' </summary>
    Private Sub FuzzyResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FuzzyResetButton.Click

        Dim dblFuzzy As Double

        If cmbLay.SelectedIndex <> -1 Then
            Dim pFeatLayer As IFeatureLayer
            Dim pFC As IFeatureClass
            pFeatLayer = LayerLookup.GetLayerByName(cmbLay.Text)
            pFC = pFeatLayer.FeatureClass
            dblFuzzy = NativeMethods.RoundFuzzyTolerance(pFC)
            FuzzyTextBox.Text = dblFuzzy.ToString(ResourceLoader.GetString(227366))

        End If

        ValidateNextButton2()

    End Sub

    ''' <summary>
    ''' A message returned with pass True is a warning: it shows in red but Next stays enabled. A
    ''' failure disables Next. If no layer is selected, Next is enabled without checking the text.
    ''' </summary>
    Private Sub ValidateNextButton2()

        Dim msg As String
        msg = String.Empty
        Dim pass As Boolean

        If cmbLay.SelectedIndex <> -1 Then
            pass = AppContext.ValidFuzzyTolerance(cmbLay.Text, FuzzyTextBox.Text, msg)
            If pass Then
                If msg.Length > 0 Then
                    Me.Wizard.labDescription.Text = msg
                    Me.Wizard.labDescription.ForeColor = Color.Red
                Else
                    Me.Wizard.labDescription.Text = Me.Wizard.CurrentPage.HelpText
                    Me.Wizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Me.Wizard.labDescription.Text = msg
                Me.Wizard.labDescription.ForeColor = Color.Red
                Me.Wizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If

        Me.Wizard.CurrentPage.NextEnabled = True

    End Sub


    Private Sub OverlapsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverlapsCheckBox.CheckedChanged

        If OverlapsCheckBox.Checked = True Then
            OverlapsTextBox.Visible = True
            cmdOverlapShape.Visible = True
            labOverlaps.Visible = True
        Else
            OverlapsTextBox.Visible = False
            cmdOverlapShape.Visible = False
            labOverlaps.Visible = False
        End If

        ValidateNextButton3()

    End Sub

    ''' <summary>
    ''' The name is kept only when the class picker returns True; otherwise the previous text stays.
    ''' </summary>
    Private Sub cmdOverlapShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOverlapShape.Click

        Dim strDefaultFullClassName As String
        strDefaultFullClassName = ResourceLoader.GetString(277329)

        If AppContext.GetClassName(strDefaultFullClassName, m_shapeClassOvl, Me) = True Then
            OverlapsTextBox.Text = m_shapeClassOvl.fullName

        End If

        ' Warns in red when the overlap class name matches the result name, but this does not
        ' block Finish.
        If OverlapsTextBox.Text = txtResult.Text Then
            Me.Wizard.labDescription.Text = ResourceLoader.GetString(263562)
            Me.Wizard.labDescription.ForeColor = Color.Red
        End If

        ValidateNextButton3()

    End Sub

    ''' <summary>
    ''' Finish on page 3 needs an overlap class name only when overlaps are being captured.
    ''' </summary>
    Private Sub ValidateNextButton3()

        ' COMMON CODE TO WIZARDS
        ' you can add a class name to the text box or select a layer from the combo box first
        ' validate that we got a shapefile all you need to check is that you don't get errors
        ' in the text box or no name was added

        Dim msg As String
        msg = String.Empty

        If OverlapsCheckBox.Checked Then
            If OverlapsTextBox.Text = String.Empty Then

                Me.Wizard.CurrentPage.FinishEnabled = False
            Else
                Me.Wizard.CurrentPage.FinishEnabled = True
            End If
            Exit Sub

        End If

        Me.Wizard.CurrentPage.FinishEnabled = True


    End Sub

#End Region

End Class
End Namespace
