' Runs a wizard that generalizes a feature layer's data with a user-given tolerance and adds the
' result to the focus map. The constructor fills the layer list. Page 1 needs a layer and an
' output class before Next is enabled, and page 2 needs a usable tolerance before Finish is
' enabled. The output class chosen through the output button is kept in outputClass and read again
' by the Finish handler. Finish runs two KeyTable checks, then one of two generalization routines
' depending on StandAloneCheckBox, and reports the outcome in a ResultLogoForm before closing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Namespace JalneVik
Public Class GeneralizePolygonsWizard

    ''' <summary>
    ''' Stays at its default until cmdResultShape_Click gets a True result from SelectOutputClass.
    ''' </summary>
    Private outputClass As App.AppContext.DatasetNameInfo
    Private fcToProcess_para As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' Loads layer names of the resource-defined type into the combo. A missing or empty list shows
    ''' a message, closes the form and skips the help-text setup.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim layerNames As New Collection
        Dim layerType As String = App.ResourceLoader.ane(9171)
        layerNames = App.LayerLookup.GetLayerNames(layerType)

        If layerNames Is Nothing Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        If layerNames.Count = 0 Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        ' Collection indexes start at 1, so the loop runs from 1 to Count.
        For i = 1 To layerNames.Count
            Me.cmbLay.Items.Add(layerNames(i))
        Next

        Me.ResultPage.HelpText = App.ResourceLoader.ane(283639)
        ' Both pages share one help text.
        Me.TolerancePage.HelpText = Me.ResultPage.HelpText
    End Sub

#Region " Control Key Code "

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub GeneralizePolygonsWizard_KeyDown(ByVal o As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.F1

                Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.ane(283594))
        End Select
    End Sub

#End Region

#Region "Button Handlers to Show Help, Cancel, and Next Page"
    Private Sub ET_HelpClick() Handles MainWizard.HelpClick

        Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, App.ResourceLoader.ane(283594))
    End Sub


    Private Sub ET_CancelClick() Handles MainWizard.CancelClick


        ' Any answer other than Yes leaves the wizard open.
        Dim ret As MsgBoxResult = MsgBox("Do you really want to cancel", _
                                         MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                                          "Exit")
        If ret <> MsgBoxResult.Yes Then Exit Sub

        Me.Close()
    End Sub

    Private Sub ET_MoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' Only a move from the tolerance page re-evaluates its Finish state.
        If CurrentPage Is TolerancePage Then

            check2pageCondition()

        End If
    End Sub

#End Region

#Region "Finish Button"
    ''' <summary>
    ''' Steps run in a fixed order: replace check, tolerance parse, two KeyTable checks,
    ''' generalization, then the result form. An early Exit Sub still reaches the Finally block.
    ''' </summary>
    Private Sub ET_FinishClick() Handles MainWizard.FinishClick
        Dim pApplication As IApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApplication.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim dlg As App.ResultLogoForm = Nothing
        Try
            Dim titleString As String = MyBase.Text
            Dim selectedLayer As String = Me.cmbLay.Text
            Dim locationOuput As String = outputClass.fullName
            ' If the old class cannot be deleted, the run stops and the message shows in red.
            ' Clearing txtResult means page 1 will disable Next until a new output is chosen.
            If outputClass.classReplace = True Then
                If App.AppContext.DeleteExistingClass(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) = False Then
                    MainWizard.labDescription.Text = "Change the name of the file. A file with name " & outputClass.fullName & " already exists."
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If


            ' Page 2 already requires text that Double.TryParse accepts and that is not zero. A
            ' Convert failure here goes to the Catch block.
            Dim inputTolerance As Double = Convert.ToDouble(Me.ToleranceTextBox.Text)
            Dim checkStandAlone As Boolean
            If Me.StandAloneCheckBox.Checked = True Then
                checkStandAlone = True
            Else
                checkStandAlone = False
            End If
            ' Starts empty and is passed to the first KeyTable check. Its text becomes the result
            ' label when that check fails, or when generalization returns Nothing.
            Dim msg_para As String = String.Empty


            dlg = New App.ResultLogoForm
            dlg.Text = titleString


            Dim pMapLayers As IFeatureLayer = App.LayerLookup.GrabLayer(selectedLayer)
            Dim pFeatureClass As IFeatureClass = pMapLayers.FeatureClass


            ' When this check returns False, the result form shows msg_para 20 pixels up and left
            ' of the wizard. The wizard then closes without generalizing.
            If App.KeyTable.ew(pFeatureClass, msg_para, Nothing) = False Then
                dlg.ResultLabel.Text = msg_para
                dlg.StartPosition = FormStartPosition.Manual
                dlg.Left = Me.Left - 20
                dlg.Top = Me.Top - 20
                dlg.Owner = Me.Owner
                dlg.ShowDialog()
                Me.Close()
                MyBase.Finalize()
                Exit Sub
            End If

            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(155480), titleString, True)

            ' The second check is built from 100 and the layer's total feature count, since
            ' FeatureCount(Nothing) applies no filter. A False result ends the run after the
            ' progress messages are updated.
            If App.KeyTable.gc(App.KeyTable.fc(100, pFeatureClass.FeatureCount(Nothing))) = False Then
                Dim relz As Boolean = App.NativeMethods.ht(titleString)

                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), titleString, True)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
                Me.Close()
                MyBase.Finalize()
                Exit Sub
            End If

            Dim outputData As IFeatureClass
            ' A checked box sends the layer to FeatureClassBuilder.GeneralizePolygonClass for appending; an unchecked
            ' one sends it to PolygonGeneralizer.GeneralizePolygons for a new feature class.
            If checkStandAlone = True Then
                outputData = App.FeatureClassBuilder.GeneralizePolygonClass(pFeatureClass, locationOuput, inputTolerance, "#")
            Else
                outputData = App.PolygonGeneralizer.GeneralizePolygons(pFeatureClass, locationOuput, inputTolerance)
            End If

            ' A Nothing result counts as failure.
            If Not outputData Is Nothing Then
                App.LayerLookup.AddFeatureClassToMap(outputData, pMap)
                dlg.ResultLabel.Text = "The generalized feature class sucessfully created"
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), titleString, True)

                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)

            Else
                ' An empty msg_para falls back to the generic failure text.
                If msg_para = String.Empty Then
                    dlg.ResultLabel.Text = "Could not completed successfully"
                Else
                    dlg.ResultLabel.Text = msg_para
                End If

                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), titleString, True)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            End If

            ' The result form opens at the wizard's top-left corner under the wizard's owner. It
            ' is shown modally before the wizard closes.
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Left = Me.Left
            dlg.Top = Me.Top
            dlg.Owner = Me.Owner
            Dim results As DialogResult = dlg.ShowDialog()
            Me.Close()
            MyBase.Finalize()
        Catch ex As Exception
            ' On any exception, the progress message is closed and the error text is shown, but
            ' the wizard stays open.
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        Finally
            ' Runs on every path, including the early exits above, so the result form is always
            ' disposed once created.
            If dlg IsNot Nothing Then dlg.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
#End Region

#Region "Page 1"

#Region "Components in Page 1"
#Region "Layer Selection"

    ''' <summary>
    ''' Choosing a layer reveals the output-path controls. The units label is filled from the
    ''' layer's spatial reference, and then the Next state is rechecked.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal o As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pMapLayers As IFeatureLayer = App.LayerLookup.GrabLayer(cmbLay.Text)
        Dim pFeatureClass As IFeatureClass = pMapLayers.FeatureClass
        Dim pGeoDataset As IGeoDataset = CType(pFeatureClass, IGeoDataset)
        Dim pFCSpatialRef As ISpatialReference2 = CType(pGeoDataset.SpatialReference, ISpatialReference2)

        UnitsLabel.Text = App.NativeMethods.GetUnits(pFCSpatialRef)

        check1PageCondition()
    End Sub
#End Region

#Region "Command Button: Result Shape "

    Private Sub cmdResultShape_Click(ByVal o As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Blocks output selection until a layer is chosen.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox("Select the layer before setting the output path", MsgBoxStyle.OkOnly, App.ResourceLoader.ane(148))
            Exit Sub
        End If
        Dim retValue As Boolean
        Dim dsName As String = "Intersect"

        ' SelectOutputClass fills outputClass. Finish later reads its fullName, classReplace,
        ' locationPath, baseName and locationCategory, so Finish relies on this call having
        ' returned True.
        retValue = App.AppContext.SelectOutputClass(dsName, outputClass, Me)

        ' A False result clears the path text, which keeps Next disabled on the following check.
        If retValue = True Then
            Me.txtResult.Text = outputClass.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        check1PageCondition()



    End Sub
#End Region
#End Region
#End Region

#Region "Page 2"
    Private Sub NumberOnlyCoord(ByVal o As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim tb As System.Windows.Forms.TextBox = CType(o, TextBox)
        Dim c As Char = e.KeyChar
        ' Setting Handled to True suppresses the typed character, so the shared filter decides
        ' which keys reach the box.
        e.Handled = App.NativeMethods.FilterNumericKey(tb, c, False)
    End Sub

#End Region

#Region "Checks"
#Region "Page 1"
    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output path text is non-empty. Each
    ''' failing case disables it and returns early.
    ''' </summary>
    Private Sub check1PageCondition()
        Dim msg As String = String.Empty


        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf Me.txtResult.Text = String.Empty Then


            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.NextEnabled = True

    End Sub
#End Region
#Region "Page 2"
    ''' <summary>
    ''' Finish is enabled only with a selected layer and tolerance text that parses to a nonzero
    ''' Double. For example, "0.5" enables Finish, while "" or "0" disables it.
    ''' </summary>
    Private Sub check2pageCondition()

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim tol As Double
        If Me.ToleranceTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        ElseIf Not Double.TryParse(Me.ToleranceTextBox.Text, tol) OrElse tol = 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If

    End Sub

    ''' <summary>
    ''' Every edit re-evaluates Finish, so clearing the box disables it immediately.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal o As Object, ByVal e As System.EventArgs) Handles ToleranceTextBox.TextChanged
        check2pageCondition()

    End Sub
#End Region
#End Region

End Class
End Namespace
