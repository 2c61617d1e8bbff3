' Smooths the polygons of a chosen map layer into a new feature class and adds the result to the
' focus map, as a two-page wizard form. The constructor fills the layer list and the parameter
' choices. Picking a layer and an output dataset enables Next on the first page, and moving on
' from the options page decides whether Finish is enabled. The Finish handler reads the controls
' and replaces any existing output when asked to. It then validates the layer, checks a
' feature-count limit and runs the smoothing. Last, it shows a result form and closes the wizard.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace JalneVik
Public Class SmoothPolygonsWizard
    ''' <summary>
    ''' Filled by SelectOutputDataset in cmdResultShape_Click and read in the Finish handler for
    ''' fullName, classReplace and the location fields, so Finish relies on the picker having
    ''' succeeded.
    ''' </summary>
    Private sWizardPath As App.AppContext.DatasetNameInfo
    Private sSavePath As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' Loads the layer names of the kind given by resource 9171 and closes the form before filling
    ''' any control when there are none.
    ''' </summary>
    Public Sub New()
        ' Lets pending window messages be processed before the controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i, k As Integer
        Dim layerNames As New Collection
        Dim sLayerKind As String = App.ResourceLoader.GetString(9171)
        layerNames = App.LayerLookup.GetLayerNames(sLayerKind)
        Dim layerCount As Integer
        ' A Nothing result and an empty collection are handled the same way: message, Close and
        ' return from the constructor.
        If layerNames Is Nothing Then
            Dim sMess As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Close()
            Return
        End If
        If layerNames.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Close()
            Return
        End If
        Parameter1ComboBox.Items.Clear()
        ' The first parameter offers 2 to 20 with default 5 and the second offers 3 to 10 with
        ' default 3. The defaults are set through Text, which is what Finish reads.
        For i = 2 To 20
            Parameter1ComboBox.Items.Add(CStr(i))
        Next
        Parameter1ComboBox.Text = CStr(5)
        For i = 3 To 10
            Parameter2ComboBox.Items.Add(CStr(i))
        Next
        Parameter2ComboBox.Text = CStr(3)
        layerCount = layerNames.Count
        ' Collection indexing is 1-based, so k runs from 1 to Count.
        For k = 1 To layerCount
            LayerComboBox.Items.Add(layerNames(k))
        Next
        ' Both pages show the same help text.
        SelectionPage.HelpText = App.ResourceLoader.GetString(288083)
        OptionsPage.HelpText = SelectionPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button, passing the form's window handle
    ''' as an Integer.
    ''' </summary>
    Private Sub SmoothPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim keyCode As Keys = e.KeyCode
        Dim hWnd As IntPtr
        Dim sTopic As String
        If keyCode = Keys.F1 Then
            hWnd = Me.Handle
            Dim handleValue As Integer = hWnd.ToInt32()
            sTopic = App.ResourceLoader.GetString(288029)
            App.HelpNative.ShowHelp(handleValue, sTopic)
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        Dim handleValue As Integer = Me.Handle.ToInt32()
        Dim sTopic As String = App.ResourceLoader.GetString(288029)
        App.HelpNative.ShowHelp(handleValue, sTopic)
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the wizard; No leaves it open as it was.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim answer As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, App.ResourceLoader.GetString(203440))
        If answer = MsgBoxResult.Yes Then
            Close()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim _arcApplication As IApplication
        _arcApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument = CType(_arcApplication.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim bSimplify As Boolean
        Dim dTolerance, dDensify As Double
        Dim sMethod As String
        Dim sWizardName, sLayerName, sResultShape As String
        Try
            sWizardName = Me.Text
            sLayerName = LayerComboBox.Text
            sResultShape = sWizardPath.fullName
            ' When the chosen output is to be replaced, the old dataset is deleted first. On
            ' failure a red message is shown, the output text is cleared and control jumps to
            ' ExitSub with the form still open.
            If sWizardPath.classReplace Then
                If App.AppContext.DeleteExistingDataset(sWizardPath.locationPath, sWizardPath.baseName, sWizardPath.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & sWizardPath.fullName & App.ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    GoTo ExitSub
                End If
            End If

            ' The method name comes from the checked radio button; the last resource is used when
            ' none of the three named options is checked.
            If OptionBezierRadio.Checked Then
                sMethod = App.ResourceLoader.GetString(60282)
            ElseIf OptionBottomRadio.Checked Then
                sMethod = App.ResourceLoader.GetString(59409)
            ElseIf OptionTopRadio.Checked Then
                sMethod = App.ResourceLoader.GetString(60267)
            Else
                sMethod = App.ResourceLoader.GetString(117545)
            End If

            bSimplify = False

            Dim nSmoothness, nFreedom As Short
            ' Text that is not a whole number makes Convert.ToInt16 throw; the Catch below reports
            ' it. The second value is read even when its combo is hidden for the Bezier option.
            nSmoothness = Convert.ToInt16(Me.Parameter1ComboBox.Text)
            nFreedom = Convert.ToInt16(Me.Parameter2ComboBox.Text)

            ' An unchecked box or an empty text both give 0; a checked box with "12.5" gives 12.5,
            ' parsed with the current culture.
            If Me.DensifyCheckBox.Checked Then
                If Me.DensifyTextBox.Text = String.Empty Then
                    dDensify = 0
                Else
                    dDensify = Convert.ToDouble(Me.DensifyTextBox.Text)
                End If
            Else
                dDensify = 0
            End If

            If Me.GeneralizeCheckBox.Checked Then
                If Me.GeneralizeTextBox.Text = String.Empty Then
                    dTolerance = 0
                Else
                    dTolerance = Convert.ToDouble(Me.GeneralizeTextBox.Text)
                End If
            Else
                dTolerance = 0
            End If


            Dim sLayerFullName As String = String.Empty
            Dim rFormPolygons As New App.ResultLogoForm
            rFormPolygons.Text = sWizardName
            Dim pFLay As IFeatureLayer = App.LayerLookup.GetFeatureLayer(sLayerName)
            Dim pFcPolygons As IFeatureClass = pFLay.FeatureClass
            ' When validation fails, sLayerFullName carries the text shown in the result form,
            ' placed 20 pixels up and left of the wizard, and the wizard then closes.
            If App.KeyTable.ValidateFeatureClass(pFcPolygons, sLayerFullName, Nothing) = False Then
                rFormPolygons.ResultLabel.Text = sLayerFullName
                rFormPolygons.StartPosition = FormStartPosition.Manual
                rFormPolygons.Left = Me.Left - 20
                rFormPolygons.Top = Me.Top - 20
                rFormPolygons.Owner = Me.Owner
                rFormPolygons.ShowDialog()
                rFormPolygons.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If

            App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(155480), sWizardName, True)

            ' The feature count is passed to GetLimitValue with 100. If CheckLimit rejects the
            ' result, a limit message is shown and the status is reset before closing.
            If Not App.KeyTable.CheckLimit(App.KeyTable.GetLimitValue(100, pFcPolygons.FeatureCount(Nothing))) Then

                Dim sttt As System.Boolean
                sttt = App.NativeMethods.ShowLimitMessage(sWizardName)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54127), sWizardName, True)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)

                rFormPolygons.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If


            Dim pFCSimplified As IFeatureClass
            ' Both builders receive the same output name, method, parameters, densify distance and
            ' tolerance.
            If bSimplify Then
                pFCSimplified = App.FeatureClassBuilder.BuildSmoothedFeatureClass(pFcPolygons, sResultShape, sMethod, nSmoothness, nFreedom, False, dDensify, dTolerance)
            Else
                pFCSimplified = App.PolygonGeneralizer.SmoothPolygons(pFcPolygons, sResultShape, sMethod, nSmoothness, nFreedom, dDensify, dTolerance)
            End If


            ' On success the new class is added to the focus map. On failure the message is
            ' sLayerFullName if validation set one, otherwise a default resource text.
            If Not (pFCSimplified Is Nothing) Then
                App.LayerLookup.AddFeatureClassToMap(pFCSimplified, pMap)
                rFormPolygons.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54127), sWizardName, True)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            Else
                If sLayerFullName = String.Empty Then
                    rFormPolygons.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    rFormPolygons.ResultLabel.Text = sLayerFullName
                End If
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54021), sWizardName, True)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            End If


            ' The result form opens at the wizard's position and takes the wizard's owner, so it
            ' stays owned after the wizard closes.
            rFormPolygons.StartPosition = FormStartPosition.Manual
            rFormPolygons.Left = Me.Left
            rFormPolygons.Top = Me.Top
            rFormPolygons.Owner = Me.Owner
            rFormPolygons.ShowDialog()
            rFormPolygons.Dispose()
            Me.Close()
            Me.Finalize()
            Return
        Catch ex As Exception
            App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
' Reached by the GoTo on deletion failure and after the Catch block; in both cases the wizard
' remains open.
ExitSub:
    End Sub
    ''' <summary>
    ''' Selecting a layer reveals the output controls and shows the layer's spatial-reference units
    ''' beside the distance boxes. DirectCast needs the layer's feature class to implement
    ''' IGeoDataset.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        ResultLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim pFLayer As IFeatureLayer = App.LayerLookup.GetFeatureLayer(LayerComboBox.Text)
        Dim pFClassOrigLayer As IFeatureClass = pFLayer.FeatureClass
        Dim pGDSOrigLayer As IGeoDataset = DirectCast(pFClassOrigLayer, IGeoDataset)
        Dim pSRefOrigLay As ESRI.ArcGIS.Geometry.ISpatialReference2 = DirectCast(pGDSOrigLayer.SpatialReference, ESRI.ArcGIS.Geometry.ISpatialReference2)
        Me.UnitsLabel.Text = App.NativeMethods.GetUnitsName(pSRefOrigLay)
        AssignVarForWizard1()
    End Sub
    ''' <summary>
    ''' A layer must be chosen first. A cancelled or failed pick clears the output text, which
    ''' disables Next again.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If LayerComboBox.SelectedIndex < 0 Then
            Dim sMess As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim sEdit As String = App.ResourceLoader.GetString(203880)
        If App.AppContext.SelectOutputDataset(sEdit, sWizardPath, Me) Then
            txtResult.Text = sWizardPath.fullName
        Else
            txtResult.Text = String.Empty
        End If
        AssignVarForWizard1()
    End Sub
#Region "function/subs"
    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output text is not empty; the layer
    ''' and output handlers both call this.
    ''' </summary>
    Private Sub AssignVarForWizard1()
        Dim sText As System.String = String.Empty
        If LayerComboBox.SelectedIndex < 0 Then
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
    ''' Applies the same numeric key filter as the Densify and Generalize handlers.
    ''' </summary>
    Private Sub Generic_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        Dim chr As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterNumericKey(txt, chr, False)

    End Sub

    ''' <summary>
    ''' When the page passed is OptionsPage, the Finish state of MainWizard.CurrentPage is
    ''' recalculated.
    ''' </summary>
    Private Sub HelpBut(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If page Is OptionsPage Then
            AssignVarFOrPage2()
        End If
    End Sub
    ''' <summary>
    ''' Finish needs a selected layer and a non-empty value for each checked option; the text of an
    ''' unchecked option is ignored.
    ''' </summary>
    Private Sub AssignVarFOrPage2()
        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If DensifyCheckBox.Checked Then
            If DensifyTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        If GeneralizeCheckBox.Checked Then
            If GeneralizeTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

#End Region

    ''' <summary>
    ''' The Bezier option hides the second parameter; the other two options show it again with their
    ''' own label.
    ''' </summary>
    Private Sub opBezier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionBezierRadio.Click
        Parameter2ComboBox.Visible = False
        Parameter2Label.Visible = False
    End Sub
    Private Sub opB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionBottomRadio.Click
        Parameter2Label.Text = App.ResourceLoader.GetString(287771)
        Parameter2ComboBox.Visible = True
        Parameter2Label.Visible = True
    End Sub

    Private Sub opT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionTopRadio.Click
        Parameter2Label.Text = App.ResourceLoader.GetString(288066)
        Parameter2ComboBox.Visible = True
        Parameter2Label.Visible = True
    End Sub


    ''' <summary>
    ''' A keystroke is discarded when FilterNumericKey returns True, because that value becomes
    ''' Handled.
    ''' </summary>
    Private Sub txtDensify_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DensifyTextBox.KeyPress
        Dim txt As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim chr As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterNumericKey(txt, chr, False)
    End Sub

    Private Sub txtGeneralize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GeneralizeTextBox.KeyPress
        Dim txt As TextBox = CType(sender, TextBox)
        Dim chr As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterNumericKey(txt, chr, False)
    End Sub

    ''' <summary>
    ''' UnitsLabel serves both distance boxes, so it is hidden only when the generalize option is
    ''' unchecked as well.
    ''' </summary>
    Private Sub chkDensify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DensifyCheckBox.CheckedChanged
        If DensifyCheckBox.Checked Then
            DensifyLabel.Visible = True
            DensifyTextBox.Visible = True
            UnitsLabel.Visible = True
        Else
            DensifyLabel.Visible = False
            DensifyTextBox.Visible = False
            If GeneralizeCheckBox.Checked = False Then
                UnitsLabel.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the densify handler; UnitsLabel is hidden only when densify is unchecked as well.
    ''' </summary>
    Private Sub chkGeneralize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneralizeCheckBox.CheckedChanged
        If GeneralizeCheckBox.Checked Then
            GeneralizeLabel.Visible = True
            GeneralizeTextBox.Visible = True
            UnitsLabel.Visible = True
        Else
            GeneralizeLabel.Visible = False
            GeneralizeTextBox.Visible = False
            If DensifyCheckBox.Checked = False Then
                UnitsLabel.Visible = False
            End If
        End If
    End Sub
End Class
End Namespace
