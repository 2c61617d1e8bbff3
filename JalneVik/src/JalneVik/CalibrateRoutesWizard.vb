' Runs a three-page wizard that collects a line layer with an id field and an output class, then a
' second layer with point-id, optional measure field and a distance, then options, and finally
' calls RouteBuilder.CalibrateRoutesWithPoints and adds the result to the focus map. Each control
' change on the first or second page calls determinarEnableV1 or determinarEnableV2, which decide
' whether Next is enabled. Finish reads every control at once. Two fields carry state between
' pages: outputClass, filled through SelectOutputClass, and sr, the spatial reference taken from
' the first layer or chosen by the user. The first layer must be picked before anything else,
' since its change handler fills RouteLayerCombo and the id field list.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports App

Namespace JalneVik
''' <summary>
''' Wizard form whose pages are driven by MainWizard events; handlers read control values directly
''' when needed, and only outputClass and sr keep state between events.
''' </summary>
Public Class CalibrateRoutesWizard

    ''' <summary>
    ''' fullName is shown in txtResult only when SelectOutputClass returns True. Because Next needs txtResult to
    ''' be non-empty, Finish reads fullName after a successful SelectOutputClass.
    ''' </summary>
    Private outputClass As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Spatial reference handed to CalibrateRoutesWithPoints. It stays Nothing until LayerCombo
    ''' changes, is then set to that layer's reference, and SRefButton_Click may replace it with the
    ''' user's choice.
    ''' </summary>
    Private sr As ISpatialReference

    ''' <summary>
    ''' If GetLayerNames returns Nothing or an empty collection, the same message is shown and the
    ''' constructor calls Close and returns early, leaving LayerCombo empty and the page help texts
    ''' unset.
    ''' </summary>
    Sub New()

        ' Processes pending window messages before the controls are built.
        Application.DoEvents()
        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        Dim col As New Collection
        col = LayerLookup.GetLayerNames(ResourceLoader.ane(9338))
        If col Is Nothing Then
            MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        If col.Count = 0 Then
            Dim res As MsgBoxResult = MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        ' Collection is 1-based, so the loop runs from 1 to Count.
        For n As Integer = 1 To col.Count
            LayerCombo.Items.Add(col.Item(n))
        Next

        'Agregar textos help:
        SourcePage.HelpText = ResourceLoader.ane(250419)
        ' All three pages share one help text, which SRefButton_Click later restores from
        ' CurrentPage.HelpText after showing an error.
        OptionsPage.HelpText = SourcePage.HelpText
        TolerancePage.HelpText = SourcePage.HelpText

    End Sub

    ''' <summary>
    ''' F1 here and the wizard's Help button open the same help topic, passing the form's window
    ''' handle.
    ''' </summary>
    Private Sub CalibrateRoutesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(250366))
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.ane(250366))
    End Sub

    ''' <summary>
    ''' Any answer other than Yes keeps the wizard open.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim op As MsgBoxResult = MsgBox(ResourceLoader.ane(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.ane(203440))
        If op <> MsgBoxResult.Yes Then Exit Sub
        ' Cancel was pressed
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaving OptionsPage re-runs the second-page checks and leaving TolerancePage enables Finish;
    ''' SourcePage needs nothing here because determinarEnableV1 already gates its Next button.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If page Is OptionsPage Then
            determinarEnableV2()
        ElseIf page Is TolerancePage Then
            determinarEnableV3()
        End If
    End Sub

    ''' <summary>
    ''' Reads all pages, deletes an existing output class when asked to, runs the calibration and
    ''' shows the outcome in a ResultLogoForm before closing the wizard. Any exception is caught,
    ''' the progress message is cleared and the exception text shown, and the wizard stays open.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = App.AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim pFClassLine As IFeatureClass = Nothing
        Dim pFClassEvents As IFeatureClass = Nothing

        Dim formTitle As String
        Dim inputRealLines As Boolean
        Dim pflTmp1 As IFeatureLayer
        Dim pflTmp2 As IFeatureLayer
        Dim inputEventLayer As String
        Dim inputIdField As String
        Dim pfcResultLayer As IFeatureClass
        Dim buffer As Double
        Dim outputFullName As String
        Dim inputEventId As String

        Try
            ' pFClassLine comes from the first-page layer and pFClassEvents from the second-page
            ' layer. They are passed to CalibrateRoutesWithPoints in that order.
            pflTmp1 = LayerLookup.GrabLayer(LayerCombo.Text)
            ' If GrabLayer returns Nothing, reading FeatureClass throws and the Catch handles it.
            pFClassLine = pflTmp1.FeatureClass

            pflTmp2 = LayerLookup.GrabLayer(RouteLayerCombo.Text)
            pFClassEvents = pflTmp2.FeatureClass

            formTitle = Me.Text
            inputEventLayer = LayerCombo.Text
            inputIdField = cmbIdField.Text
            outputFullName = outputClass.fullName

            ' When classReplace is set, DeleteExistingClass must return True before anything is written. Otherwise
            ' the red message is shown and Finish stops.
            If outputClass.classReplace Then
                If App.AppContext.DeleteExistingClass(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) Then
                Else
                    MainWizard.labDescription.Text = ResourceLoader.ane(203465) & outputClass.fullName & ResourceLoader.ane(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    ' Clearing txtResult makes determinarEnableV1 block the first page's Next
                    ' until an output class is chosen again.
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            inputEventId = cmbPointId.Text
            ' UseMeasureRadio gives inputRealLines False and NoMeasureRadio gives True; with
            ' neither checked the default False is passed.
            If UseMeasureRadio.Checked = True Then
                inputRealLines = False
            ElseIf NoMeasureRadio.Checked = True Then
                inputRealLines = True
            End If

            Dim measureField As String = MeasureCombo.Text
            ' A non-numeric distance ends Finish with no message and no change to the form;
            ' determinarEnableV2 only checks that the text is not empty.
            If Not IsNumeric(DistanceTextBox.Text) Then
                Exit Sub
            Else
                buffer = CDbl(DistanceTextBox.Text)
            End If

            Dim criteriaType As Boolean

            ' StartFromLastRadio gives True; StartFromFirstRadio, or neither radio checked, leaves
            ' False.
            If StartFromLastRadio.Checked = True Then
                criteriaType = True
            ElseIf StartFromFirstRadio.Checked = True Then
                criteriaType = False
            End If

            ' The value passed as SmoothOption comes from SelectedOnlyCheck.
            Dim SmoothOption As Boolean = SelectedOnlyCheck.Checked

            ' Builds a bit mask from the three InterpolateCheck boxes with weights 1, 2 and 4. For
            ' example, boxes 0 and 2 checked give 1 + 4 = 5, and none checked gives 0.
            Dim outputRefSysType As Integer = 0

            If InterpolateCheck0.Checked = True Then
                outputRefSysType += 1
            End If

            If InterpolateCheck1.Checked = True Then
                outputRefSysType += 2
            End If

            If InterpolateCheck2.Checked = True Then
                outputRefSysType += 4
            End If

            Dim pErrMsg As String = String.Empty

            ' The result form is created before the run, filled in afterwards, and shown modally
            ' at the wizard's position.
            Dim fMain As ResultLogoForm
            fMain = New ResultLogoForm
            fMain.Text = formTitle

            pfcResultLayer = Nothing

            Dim specstr As String = ResourceLoader.ane(155480)

            ' Shows a progress message before the long call; the matching ShowMessage calls whose
            ' last argument is False run on success, on failure and in the Catch.
            Call DialogHelper.ShowMessage(specstr, formTitle, True)

            ' Ejecutando método directamente:
            pfcResultLayer = RouteBuilder.CalibrateRoutesWithPoints(pFClassLine, pFClassEvents, outputFullName, inputIdField, inputEventId, _
             inputRealLines, measureField, criteriaType, outputRefSysType, SmoothOption, buffer, sr)

            ' A Nothing result counts as failure; otherwise the new class is added to the focus
            ' map before the success text is set.
            If Not pfcResultLayer Is Nothing Then
                Call LayerLookup.AddFeatureClassToMap(pfcResultLayer, pMap)

                fMain.ResultLabel.Text = ResourceLoader.ane(137087)
                Call DialogHelper.ShowMessage(ResourceLoader.ane(54127), formTitle, True)
                Call DialogHelper.ShowMessage(ResourceLoader.ane(54036), String.Empty, False)
            Else
                If pErrMsg = String.Empty Then
                    fMain.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    fMain.ResultLabel.Text = pErrMsg
                End If

                Call DialogHelper.ShowMessage(ResourceLoader.ane(54021), formTitle, True)
                Call DialogHelper.ShowMessage(ResourceLoader.ane(54036), String.Empty, False)
            End If

            ' Manual positioning copies the wizard's top-left corner, so the result form opens
            ' over it, owned by the wizard's own Owner.
            fMain.StartPosition = FormStartPosition.Manual
            fMain.Left = Me.Left
            fMain.Top = Me.Top
            fMain.Owner = Owner
            fMain.ShowDialog()
            fMain.Dispose()
            ' The wizard closes once the result form is dismissed, whether the run succeeded or
            ' failed.
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.ane(54036), String.Empty, False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Choosing the first layer resets what depends on it: sr and the units and reference labels
    ''' take that layer's spatial reference, RouteLayerCombo is emptied and refilled, cmbIdField is
    ''' refilled, and the first-page controls become visible. Any spatial reference picked earlier
    ''' with SRefButton is replaced.
    ''' </summary>
    Private Sub LayerCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerCombo.SelectedIndexChanged

        Dim m_pFeatureLayer3 As IFeatureLayer

        Dim col As Collection
        Dim pSpatialReference2 As ISpatialReference
        Dim pgeodatast As IGeoDataset
        Dim m_pFeatureClass3 As IFeatureClass

        m_pFeatureLayer3 = LayerLookup.GrabLayer(LayerCombo.Text)
        m_pFeatureClass3 = m_pFeatureLayer3.FeatureClass
        pgeodatast = CType(m_pFeatureClass3, IGeoDataset)

        pSpatialReference2 = pgeodatast.SpatialReference
        UnitsLabel.Text = NativeMethods.GetUnits(pSpatialReference2)
        SRefLabel.Text = pSpatialReference2.Name
        sr = pSpatialReference2

        col = New Collection

        Me.RouteLayerCombo.Items.Clear()
        Me.RouteLayerCombo.Text = String.Empty

        col = LayerLookup.GetLayerNames(ResourceLoader.ane(16459))
        For n As Integer = 1 To col.Count
            Me.RouteLayerCombo.Items.Add(col.Item(n))
        Next

        ' Mode 1 fills only cmbIdField.
        Me.llenarCampos(LayerCombo.Text, 1)

        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.LayerLabel.Visible = True
        Me.IdFieldLabel.Visible = True
        Me.cmbIdField.Visible = True
        Me.SRefGroup.Visible = True

        Me.determinarEnableV1()

    End Sub

    ''' <summary>
    ''' An output class can only be chosen after a first layer. The Boolean from SelectOutputClass
    ''' decides whether txtResult shows outputClass.fullName or is emptied, and that text then gates
    ''' Next.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim s As String

        If LayerCombo.SelectedIndex < 0 Then
            Call MsgBox(ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
            Exit Sub
        End If

        s = ResourceLoader.ane(203880)

        If App.AppContext.SelectOutputClass(s, outputClass, Me) Then
            txtResult.Text = outputClass.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Me.determinarEnableV1()

    End Sub

    ''' <summary>
    ''' Next on the first page needs a layer, an id field and an output name, checked in that order;
    ''' the first one missing disables Next. txtResult is tested instead of outputClass, so a failed
    ''' or cleared selection also blocks Next.
    ''' </summary>
    Private Sub determinarEnableV1()

        If LayerCombo.SelectedIndex < 0 Then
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

    ''' <summary>
    ''' Opens a spatial reference picker that starts from the first layer's reference and passes its
    ''' XY, Z and M precision flags. A Nothing result resets sr to the layer's reference. A choice
    ''' that CanProject rejects also resets sr and shows the red message. An accepted choice updates
    ''' the units and name labels and restores the normal help text and colour.
    ''' </summary>
    Private Sub SRefButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SRefButton.Click

        Dim m_pFeatureLayer3 As IFeatureLayer

        Dim pgeodatast As IGeoDataset
        Dim m_pFeatureClass3 As IFeatureClass

        Dim pSpatialReference2 As ISpatialReference

        m_pFeatureLayer3 = LayerLookup.GrabLayer(LayerCombo.Text)
        m_pFeatureClass3 = m_pFeatureLayer3.FeatureClass
        pgeodatast = CType(m_pFeatureClass3, IGeoDataset)

        pSpatialReference2 = pgeodatast.SpatialReference

        sr = NativeMethods.GetUserSpatialRef(pSpatialReference2, pSpatialReference2.HasXYPrecision(), pSpatialReference2.HasZPrecision(), pSpatialReference2.HasMPrecision(), Me.Handle.ToInt32)

        If Not sr Is Nothing Then
            ' If CanProject returns False, sr goes back to the layer's own reference and the red message
            ' is shown.
            If NativeMethods.CanProject(pSpatialReference2, sr) = False Then
                sr = pSpatialReference2
                MainWizard.labDescription.Text = ResourceLoader.ane(209651)
                MainWizard.labDescription.ForeColor = Color.Red
                Exit Sub
            End If
            UnitsLabel.Text = NativeMethods.GetUnits(sr)
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = SystemColors.ControlText

            SRefLabel.Text = sr.Name
        Else
            sr = pSpatialReference2
        End If

        Call Me.determinarEnableV1()

    End Sub

    ''' <summary>
    ''' Picking the second layer fills the point-id and measure lists, then re-checks the page.
    ''' </summary>
    Private Sub RouteLayerCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RouteLayerCombo.SelectedIndexChanged

        Call llenarCampos(RouteLayerCombo.Text, 2)

        Call Me.determinarEnableV2()

    End Sub

    ''' <summary>
    ''' Fills field lists from the layer named by e. With f = 1, cmbIdField gets every field whose
    ''' esriFieldType is at or below String: the four numeric types and String. Any other f fills
    ''' cmbPointId with that same set, while MeasureCombo gets only the numeric ones. For example, a
    ''' String field goes to cmbPointId only, and a Date field goes to neither.
    ''' </summary>
    Private Sub llenarCampos(ByVal e As String, ByVal f As Integer)

        Dim lstData As IField = Nothing
        Dim li As Integer
        Dim pflBase As IFeatureLayer
        Dim pfcBase As IFeatureClass = Nothing
        Dim flds As ESRI.ArcGIS.Geodatabase.IFields

        pflBase = LayerLookup.GrabLayer(e)
        pfcBase = pflBase.FeatureClass
        flds = pfcBase.Fields

        If f = 1 Then
            Me.cmbIdField.Items.Clear()

            For li = 0 To flds.FieldCount - 1
                lstData = flds.Field(li)

                If lstData.Type <= esriFieldType.esriFieldTypeString Then
                    Me.cmbIdField.Items.Add(lstData.Name)
                End If
            Next

            Return
        End If

        Me.cmbPointId.Items.Clear()
        Me.MeasureCombo.Items.Clear()

        For li = 0 To flds.FieldCount - 1
            lstData = flds.Field(li)

            If lstData.Type < esriFieldType.esriFieldTypeString Then
                Me.cmbPointId.Items.Add(lstData.Name)
                Me.MeasureCombo.Items.Add(lstData.Name)
            ElseIf lstData.Type = esriFieldType.esriFieldTypeString Then
                Me.cmbPointId.Items.Add(lstData.Name)
            End If
        Next

        ' Without M values, NoMeasureRadio is disabled and UseMeasureRadio forced on, so a measure
        ' field becomes required. Setting Checked in code does not raise Click, so MeasureCombo is
        ' enabled by the determinarEnableV2 call that follows in
        ' RouteLayerCombo_SelectedIndexChanged.
        If NativeMethods.HasM(pfcBase) Then
            Me.NoMeasureRadio.Enabled = True
        Else
            Me.NoMeasureRadio.Enabled = False
            Me.UseMeasureRadio.Checked = True
        End If

    End Sub

    Private Sub UseMeasureRadio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseMeasureRadio.Click
        Me.MeasureCombo.Enabled = True

        determinarEnableV2()

    End Sub

    ''' <summary>
    ''' With NoMeasureRadio no measure field is used, so the combo is cleared and disabled and Next
    ''' no longer waits for it.
    ''' </summary>
    Private Sub NoMeasureRadio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoMeasureRadio.Click
        Me.MeasureCombo.Text = String.Empty
        Me.MeasureCombo.Enabled = False

        determinarEnableV2()

    End Sub

    ''' <summary>
    ''' A True return from FilterNumericKey marks the key handled, which discards that keystroke.
    ''' </summary>
    Private Sub DistanceTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DistanceTextBox.KeyPress
        e.Handled = NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)

    End Sub

    ''' <summary>
    ''' Only emptiness of the distance gates Next; whether the text is numeric is checked in Finish.
    ''' </summary>
    Private Sub DistanceTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DistanceTextBox.TextChanged

        Call determinarEnableV2()

    End Sub

    Private Sub cmbPointId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPointId.SelectedIndexChanged

        Call determinarEnableV2()

    End Sub

    Private Sub MeasureCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeasureCombo.SelectedIndexChanged

        Call determinarEnableV2()

    End Sub

    ''' <summary>
    ''' Next on the second page needs a route layer, a measure field when UseMeasureRadio is
    ''' checked, a point-id field and a non-empty distance. It also keeps MeasureCombo's enabled
    ''' state in line with the radios, which is why every control on the page calls it. Example:
    ''' NoMeasureRadio checked, layer and point id chosen and distance "5" gives Next enabled
    ''' without any measure field.
    ''' </summary>
    Private Sub determinarEnableV2()
        If Me.RouteLayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If UseMeasureRadio.Checked = True Then
            Me.MeasureCombo.Enabled = True
            If Me.MeasureCombo.SelectedIndex < 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        ElseIf NoMeasureRadio.Checked = True Then
            Me.MeasureCombo.Text = String.Empty
            Me.MeasureCombo.Enabled = False
        End If

        If Me.cmbPointId.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.DistanceTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' Finish is enabled with no checks; the options page has no required fields.
    ''' </summary>
    Private Sub determinarEnableV3()

        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub UseMeasureRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseMeasureRadio.CheckedChanged

    End Sub
End Class
End Namespace
