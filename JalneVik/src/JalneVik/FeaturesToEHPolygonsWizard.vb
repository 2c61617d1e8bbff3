' Runs a wizard form where the user picks an input feature layer and an output feature class, then
' builds polygon output with one of several operations chosen by the function key passed to the
' constructor. The constructor uses that key to filter which layers fill the combo box and to set
' which option groups, title and help text are shown; the same key picks the help topic for F1 and
' the Help button. Choosing a layer or an output both end in enableFinish, so Finish is enabled
' only once both are set. Finish reads the output chosen by the save dialog, optionally deletes an
' existing class, creates the new one, adds it to the focus map and shows a results form.
Imports App

Namespace JalneVik
Public Class FeaturesToEHPolygonsWizard

    ''' <summary>
    ''' Filled only by the save dialog in cmdResultShape_Click; Wizard_FinishClick reads its name,
    ''' replace flag and location, which is why Finish stays disabled until that dialog has
    ''' succeeded.
    ''' </summary>
    Private outputClass As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Set once in the constructor and never changed; it decides the layer filter, visible groups,
    ''' captions, help topic and which builder call runs on Finish. It is compared against both
    ''' literal keys and resource strings, so both kinds must stay distinct.
    ''' </summary>
    Private sFunction As String

    Public Sub New(ByVal sFun As String)

        Call Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        sFunction = sFun

        ' The empty Collection is replaced by whatever GetLayerKeys returns; any key other than
        ' the three literals falls to the last branch and uses its filter.
        Dim oLayerKeys As New Collection
        If sFunction = "PtsToPolys" Then
            oLayerKeys = LayerLookup.GetLayerKeys(ResourceLoader.GetString(129682))
        ElseIf sFunction = "ClipPolysWithPolys" Then
            oLayerKeys = LayerLookup.GetLayerKeys(ResourceLoader.GetString(111004))
        ElseIf sFunction = "PolysToEH" Then
            oLayerKeys = LayerLookup.GetLayerKeys(ResourceLoader.GetString(9171))
        Else
            oLayerKeys = LayerLookup.GetLayerKeys(ResourceLoader.GetString(129691))
        End If

        ' A null result and an empty result get the same message and leave the rest of setup
        ' undone, so the combo box and captions are never filled.
        If oLayerKeys Is Nothing Then
            Dim oretA As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If oLayerKeys.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        ' Visual Basic Collection items are 1-based, hence the loop from 1 to Count.
        For i As Integer = 1 To oLayerKeys.Count
            cmbLay.Items.Add(oLayerKeys.Item(i))
        Next

        ' Only the first branch shows the expand group, and only "PtsToPolys" shows the
        ' orientation group; a key matching none of the branches keeps the designer's default
        ' visibility and text.
        If sFunction = ResourceLoader.GetString(55572) Then
            ExpandGroup.Visible = True
            OrientGroup.Visible = False

            Me.Text = ResourceLoader.GetString(258077)
            Wizard.HelpTitle = ResourceLoader.GetString(258134)
            MainPage.HelpText = ResourceLoader.GetString(258177)
        ElseIf sFunction = ResourceLoader.GetString(55559) Then
            ExpandGroup.Visible = False
            OrientGroup.Visible = False

            Me.Text = ResourceLoader.GetString(258493)
            Wizard.HelpTitle = ResourceLoader.GetString(258562)
            MainPage.HelpText = ResourceLoader.GetString(258593)
        ElseIf sFunction = ResourceLoader.GetString(55537) Then
            ExpandGroup.Visible = False
            OrientGroup.Visible = False

            Me.Text = ResourceLoader.GetString(258887)
            Wizard.HelpTitle = ResourceLoader.GetString(258950)
            MainPage.HelpText = ResourceLoader.GetString(258983)
        ElseIf sFunction = "PolysToEH" Then
            ExpandGroup.Visible = False
            OrientGroup.Visible = False

            Me.Text = "Polygons To Extended Hull Polygons"
            Wizard.HelpTitle = "Polygons To EH Polygons"
            MainPage.HelpText = "Creates alternative polygons as combination of original polygon features, " + _
                "using a type of convex hull around each polygon. These output polygons can be used " + _
                "to clip lines - if you will need to use HMClip in later steps."
        ElseIf sFunction = "PtsToPolys" Then
            ExpandGroup.Visible = False
            OrientGroup.Visible = True

            Me.Text = ResourceLoader.GetString(259915)
            Wizard.HelpTitle = ResourceLoader.GetString(259968)
            MainPage.HelpText = "Creates small polygons around the input point features with a specified size.  " + vbCrLf + vbCrLf + _
            "The Create option(s) specify which output features will be created."
        ElseIf sFunction = "ClipPolysWithPolys" Then
            ExpandGroup.Visible = False
            OrientGroup.Visible = False

            Me.Text = "Clip Polygons"
            Wizard.HelpTitle = "Clip Polygons by Polygons"
            MainPage.HelpText = "Output polygon features will only be those polygons which overlap with the features in " + _
                "the clip polygons layer."
        End If

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic per function key as Wizard_HelpClick, so the two mappings must
    ''' be changed together; other keys are ignored.
    ''' </summary>
    Private Sub FeaturesToEHPolygonsWizard_KeyUp_F1(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            If sFunction = ResourceLoader.GetString(55572) Then
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257803))
            ElseIf sFunction = ResourceLoader.GetString(55559) Then
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257850))
            ElseIf sFunction = ResourceLoader.GetString(55537) Then
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257907))
            ElseIf sFunction = "PolysToEH" Then
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257950))
            ElseIf sFunction = "PtsToPolys" Then
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257997))
            ElseIf sFunction = "ClipPolysWithPolys" Then
                Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(258046))
            End If
        End If
    End Sub

    Private Sub Wizard_HelpClick() Handles Wizard.HelpClick
        If sFunction = ResourceLoader.GetString(55572) Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257803))
        ElseIf sFunction = ResourceLoader.GetString(55559) Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257850))
        ElseIf sFunction = ResourceLoader.GetString(55537) Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257907))
        ElseIf sFunction = "PolysToEH" Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257950))
        ElseIf sFunction = "PtsToPolys" Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(257997))
        ElseIf sFunction = "ClipPolysWithPolys" Then
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(258046))
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the form; No leaves every entry as it was.
    ''' </summary>
    Private Sub Wizard_CancelClick() Handles Wizard.CancelClick
        Dim ouserConfirm As MsgBoxResult = MsgBox("Cancel Tool?", _
            MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel")
        If ouserConfirm = MsgBoxResult.Yes Then Me.Close()
    End Sub


    Private Sub Wizard_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard.OnMoveNext
    End Sub

    ''' <summary>
    ''' Takes the focus map from the host application's document before the Try, so the new layer
    ''' lands in whatever map the user is viewing.
    ''' </summary>
    Private Sub Wizard_FinishClick() Handles Wizard.FinishClick

        Dim m_application As ESRI.ArcGIS.Framework.IApplication
        m_application = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)

        Dim pMap As ESRI.ArcGIS.Carto.IMap

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = CType(m_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

        pMap = pMxDoc.FocusMap

        ' Any exception inside this block clears the status and shows its message, and the wizard
        ' stays open so the user can retry.
        Try
            'Get data from Wizard
            Dim sOrient As String
            Dim t As Double
            Dim bExists As Boolean
            Dim sSelectableLayers As String

            Dim sOutFile As String
            Dim sTitle As String
            Dim sLay As String
            Dim bClass As Boolean

            Dim fWizLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim oFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim oOutFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

            sTitle = Me.Text
            sLay = cmbLay.Text
            sOutFile = outputClass.fullName

            'Check if output feature class exists and can be overwritten
            bClass = outputClass.classReplace
            ' If a replace was requested and the delete fails, the error appears in red, txtResult
            ' is cleared and enableFinish then disables Finish, forcing the user to choose an
            ' output again.
            If bClass = True Then
                If App.AppContext.DeleteFeatureClass(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) = False Then
                    Me.Wizard.labDescription.Text = ResourceLoader.GetString(203465) & outputClass.fullName & ResourceLoader.GetString(203500)
                    Me.Wizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    enableFinish()
                    Exit Sub
                End If
            End If

            ' GEODESIC is the default for every function; only "PtsToPolys" reads the orientation
            ' buttons, and if none is checked the default stays.
            sOrient = "GEODESIC"
            If sFunction = "PtsToPolys" Then
                'Check which orientation option was chosen
                If Me.Orient0Option.Checked = True Then
                    sOrient = "GEODESIC"
                ElseIf Me.Orient1Option.Checked = True Then
                    sOrient = "PLANAR"
                ElseIf Me.Orient2Option.Checked = True Then
                    sOrient = "RIGHT_ANGLE"
                End If
            End If

            ' Starts empty and serves as a message: it is shown when CheckFeatureClass fails, and
            ' in the later failure branch it replaces the generic text when not empty.
            sSelectableLayers = String.Empty

            'Declare and instantiate form
            Dim fResults As New ResultLogoForm

            fResults.Text = sTitle

            oOutFClass = Nothing
            fWizLayer = LayerLookup.GetLayer(sLay)
            oFClass = fWizLayer.FeatureClass

            ' The clip path skips the feature class check, the count limit and the expand value,
            ' and calls a separate builder.
            If sFunction = "ClipPolysWithPolys" Then
                Call DialogHelper.ShowStatus("Converting", sTitle, True)

                'Create output feature class
                oOutFClass = FeatureClassBuilder2.CreateClipOutput(oFClass, sOutFile, "Polygon")
            Else
                ' On a failed check the results form is placed 20 pixels up and left of the wizard
                ' to show the message, then the wizard closes without creating anything.
                If KeyTable.CheckFeatureClass(oFClass, sSelectableLayers, Nothing) = False Then
                    fResults.ResultLabel.Text = sSelectableLayers
                    fResults.StartPosition = FormStartPosition.Manual
                    fResults.Left = Me.Left - 20
                    fResults.Top = Me.Top - 20
                    fResults.Owner = Me.Owner
                    fResults.ShowDialog()
                    fResults.Dispose()

                    'Close functionality form:
                    Me.Close()
                    Me.Finalize()
                    Exit Sub
                End If

                Call DialogHelper.ShowStatus("Converting", sTitle, True)

                ' The limit test feeds 100 and the input's total feature count (no filter) to
                ' GetLimit; when over the limit the status is closed with the same two calls used
                ' after success, and the wizard closes.
                If KeyTable.IsWithinLimit(KeyTable.GetLimit(100, oFClass.FeatureCount(Nothing))) = False Then
                    bExists = NativeMethods.ShowLimitMessage(sTitle)
                    Call DialogHelper.ShowStatus(ResourceLoader.GetString(54127), sTitle, True)
                    Call DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)

                    fResults.Dispose()
                    Me.Close()
                    Me.Finalize()
                    Exit Sub
                End If

                'Expand percentage
                If IsNumeric(ExpandTextBox.Text) Then
                    t = CDbl(ExpandTextBox.Text)
                Else
                    t = 0
                End If

                'Create output feature class
                oOutFClass = FeatureClassBuilder2.CreateOutput(oFClass, sOutFile, "Polygon", sFunction, sOrient, t)
            End If

            ' A null class from either builder counts as failure; the result label then shows
            ' sSelectableLayers if it holds text, otherwise a generic resource message.
            If Not oOutFClass Is Nothing Then
                'Add layer to map
                Call LayerLookup.AddLayer(oOutFClass, pMap)
                fResults.ResultLabel.Text = ResourceLoader.GetString(137087)
                Call DialogHelper.ShowStatus(ResourceLoader.GetString(54127), sTitle, True)
                Call DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
            Else
                If sSelectableLayers = String.Empty Then
                    fResults.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    fResults.ResultLabel.Text = sSelectableLayers
                End If
                Call DialogHelper.ShowStatus(ResourceLoader.GetString(54021), sTitle, True)
                Call DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
            End If

            'Show results form
            fResults.StartPosition = FormStartPosition.Manual
            fResults.Left = Me.Left
            fResults.Top = Me.Top
            fResults.Owner = Me.Owner

            Dim oMSGDilog As DialogResult
            oMSGDilog = fResults.ShowDialog()
            fResults.Dispose()

            ' The wizard closes once the results form is dismissed, whether the output was created
            ' or not.
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            Call DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub


    ''' <summary>
    ''' Reads the spatial reference of the selected layer's feature class to show its units, reveals
    ''' the output controls, and rechecks Finish in case an output was already chosen.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim oFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim fWizLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GetLayer(cmbLay.Text)
        oFClass = fWizLayer.FeatureClass

        Dim oGeoDataSet As ESRI.ArcGIS.Geodatabase.IGeoDataset
        oGeoDataSet = CType(oFClass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
        Dim oSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
        oSpatRef = oGeoDataSet.SpatialReference
        UnitsLabel.Text = NativeMethods.GetUnitsText(oSpatRef)

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        enableFinish()

    End Sub

    ''' <summary>
    ''' Refuses to open the dialog until a layer is selected, since the output controls belong to
    ''' that layer choice.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click
        ' Displays the SaveAs dialog box.

        If cmbLay.SelectedIndex < 0 Then
            Dim oRetA As MsgBoxResult = MsgBox("Please add a layer before workflow." & _
            vbNewLine & "For more info read Add Records Layers help manual", MsgBoxStyle.OkOnly, "Please add a layer before workflow")
            Exit Sub
        End If

        Dim bDialog As Boolean

        ' On success outputClass holds the chosen output. On cancel the text is cleared, which keeps
        ' Finish disabled.
        bDialog = App.AppContext.ShowSaveDialog("Save Results Shape", outputClass, Me)
        ' A successful dialog shows the chosen name, which enableFinish treats as the sign that an
        ' output exists.
        If bDialog = True Then
            txtResult.Text = outputClass.fullName
        Else
            txtResult.Text = String.Empty
        End If

        enableFinish()

    End Sub

    ''' <summary>
    ''' Finish is enabled only with a selected layer and non-empty output text; for example
    ''' SelectedIndex 0 with an empty txtResult leaves it disabled, and SelectedIndex -1 disables it
    ''' whatever the text.
    ''' </summary>
    Private Sub enableFinish()

        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard.CurrentPage.FinishEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            Me.Wizard.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard.CurrentPage.FinishEnabled = True
        End If

    End Sub

End Class
End Namespace
