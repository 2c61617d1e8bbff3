' A wizard form that takes a feature layer from the current map, an output path and a tolerance,
' and on Finish hands them to a routine that returns a new feature class, which is then added to
' the focus map. The constructor fills the layer combo. Choosing a layer or browsing for an output
' calls SetButtonsPagina2 to enable Next. Tolerance edits and leaving OptionsPage call
' SetButtonsPage5 to enable Finish. The browse handler fills outputClass, and Finish reads it.
' Finish runs its checks in order and stops at the first one that fails, before any output is
' built.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Namespace JalneVik
Partial Public Class CreateClusterPolygonsWizard
    Inherits System.Windows.Forms.Form

    Private nameF As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' If the lookup returns Nothing or an empty collection, the user is told and Close is called
    ''' before the combo and help texts are set.
    ''' </summary>
    Public Sub New()

        ' Pending window messages are processed before the designer builds the controls.
        Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim ordL As Collection = New Collection
        ordL = App.LayerLookup.FeatureLayersInMapOrd(App.ResourceLoader.GetString(16459))
        If ordL Is Nothing Then
            MsgBox("There are no feature layers in the map.", MsgBoxStyle.OkOnly, "No feature layers")
            Me.Close()
            Return
        End If
        If ordL.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox("There are no feature layers in the map.", MsgBoxStyle.OkOnly, "No feature layers")
            Me.Close()
            Return
        End If

        ' The Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For j As Integer = 1 To ordL.Count
            cmbLay.Items.Add(ordL(j))
        Next

        ' Both pages show the same help text.
        LayerPage.HelpText = App.ResourceLoader.GetString(206471)
        OptionsPage.HelpText = LayerPage.HelpText
    End Sub

#Region "help"

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub CreateClusterPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                App.HelpNative.WizardHelp(Me.Handle.ToInt32, "CreateClusterPolygons.htm")
        End Select


    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.WizardHelp(Me.Handle.ToInt32, "CreateClusterPolygons.htm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim result As MsgBoxResult = MsgBox("Do you want to cancel this operation and close the wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, App.ResourceLoader.GetString(203440))

        ' Any answer other than Yes leaves the wizard open with its inputs unchanged.
        If result <> MsgBoxResult.Yes Then
            Return
        End If
        Me.Close()

    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' Only a move from OptionsPage re-evaluates the Finish button; moves from other pages are
        ' ignored here.
        If page Is OptionsPage Then
            SetButtonsPage5()
        End If

    End Sub

#End Region


#Region "Finish click"


    ''' <summary>
    ''' The steps run in this order: resolve the input layer, check an existing output when
    ''' replacing, parse the tolerance, run the feature-count check, run the limit check, build,
    ''' then report in the result form.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap

        Try

            Dim field As String

            Dim words As String

            Dim pFClassInput As IFeatureClass

            Dim oFC As IFeatureClass
            Dim tolerance As Double
            Dim fullName As String

            Dim bFinal As Boolean

            Dim resultCode As DialogResult

            words = Me.Text

            field = Me.cmbLay.Text
            Dim pFlayer As IFeatureLayer = App.LayerLookup.GetFeatureLayer(field)
            pFClassInput = pFlayer.FeatureClass

            ' outputClass is filled by the browse button's save dialog.
            fullName = outputClass.fullName


            ' When replacing is flagged the target must already exist; otherwise a red message is
            ' shown and the method returns without closing, so the user can pick another output.
            If outputClass.classReplace = True Then
                If App.AppContext.FileExists(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) = False Then

                    Me.MainWizard.labDescription.Text = "Please enter valid output feature class name.  File   " & outputClass.fullName & "   does not exist."
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""

                    Return
                End If
            End If

            ' Text that does not convert to Double makes this throw, which lands in the Catch
            ' block and leaves the wizard open.
            tolerance = CType(Me.ToleranceBox.Text, Double)
            bFinal = HolesCheckBox.Checked

            Dim frmWait As New App.ResultLogoForm
            frmWait.Text = words
            ' This string is read after CheckFeatureCountEnvelope and fClusterPol, so it carries
            ' their message text to the result form.
            Dim tolerance0 As String = String.Empty
            ' On failure the message is shown in the result form, offset 20 pixels up and left of
            ' the wizard, and the wizard closes without building anything.
            If App.KeyTable.CheckFeatureCountEnvelope(pFClassInput, tolerance0, _
                                       Nothing) = False Then
                frmWait.ResultLabel.Text = tolerance0
                frmWait.StartPosition = FormStartPosition.Manual
                frmWait.Left = Me.Left - 20
                frmWait.Top = Me.Top - 20
                frmWait.Owner = Me.Owner

                frmWait.ShowDialog()
                frmWait.Dispose()


                Me.Close()
                Me.Finalize()
                Return

            End If


            ' The wait message is raised before the limit check, so each later exit hides it again
            ' with the second ShowWaitMessage call.
            App.DialogHelper.ShowWaitMessage("Wait....", words, True)

            ' The limit is computed from the input's total feature count, taken with no filter.
            If App.KeyTable.IsAllowed(App.KeyTable.FeatureLimit(100, pFClassInput.FeatureCount(Nothing))) = False Then
                Dim j As Boolean = App.NativeMethods.DeleteGLayer(words)

                Dim bLimitShown As Boolean = App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54127), words, True)
                App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54036), "", False)
                frmWait.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If


            ' A returned Nothing means the build failed; any text left in tolerance0 explains why.
            oFC = App.AppPaths.fClusterPol(pFClassInput, fullName, _
                                                        tolerance, bFinal, tolerance0)

            If oFC Is Nothing = False Then
                ' Only a successful result is added to the focus map.
                App.LayerLookup.AddLayerFromFile(oFC, pMap)
                frmWait.ResultLabel.Text = "Operation complete."
                Dim bDoneShown As Boolean = App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54127), words, True)
                Dim bDoneHidden As Boolean = App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54036), "", False)

            Else
                ' If the routine left no message, a generic error text is used instead.
                If tolerance0 = String.Empty Then
                    frmWait.ResultLabel.Text = "Feature creation had errors."
                Else
                    frmWait.ResultLabel.Text = tolerance0
                End If
                Dim bErrorShown As Boolean = App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54021), words, True)
                Dim bErrorHidden As Boolean = App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54036), "", False)
            End If


            ' The result form opens at the wizard's position, modal and with the wizard's owner,
            ' and the wizard closes only after it is dismissed.
            frmWait.StartPosition = FormStartPosition.Manual
            frmWait.Left = Me.Left
            frmWait.Top = Me.Top
            frmWait.Owner = Me.Owner
            resultCode = frmWait.ShowDialog
            frmWait.Dispose()


            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' The wait message is hidden before the error box, and the wizard stays open so the
            ' inputs can be corrected.
            App.DialogHelper.ShowWaitMessage(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' This runs on success, on an early Return and on a caught exception.
            ' The document and map references are shared with the host and are left for it to manage.
        End Try


    End Sub

#End Region


    ''' <summary>
    ''' Selecting a layer reveals the output controls and fills UnitsLabel from the spatial
    ''' reference of the layer's feature class.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        Dim pFClassInput As IFeatureClass
        Dim pFLay As IFeatureLayer
        Dim pGeoDs As IGeoDataset
        Dim pSpatRef2 As ISpatialReference2

        pFLay = App.LayerLookup.GetFeatureLayer(Me.cmbLay.Text)
        pFClassInput = pFLay.FeatureClass
        pGeoDs = CType(pFClassInput, IGeoDataset)
        pSpatRef2 = CType(pGeoDs.SpatialReference, ISpatialReference2)
        UnitsLabel.Text = App.NativeMethods.getspatialref(pSpatRef2)

        ' Next is re-checked because the selection is one of its two conditions.
        SetButtonsPagina2()
    End Sub

#Region "Salvare fisier Result Point"

    'Salvare fisier Result Point


    Private outputClass As App.AppContext.DatasetNameInfo

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' Browsing needs a selected input layer first.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim result2 As MsgBoxResult = _
                MsgBox("No input feature layer is selected", MsgBoxStyle.OkOnly, "No input layer")
            Return
        End If

        Dim FilterIndex As String = "ShapeFile"
        ' A cancelled or failed save dialog clears the path, which then disables Next.
        If App.AppContext.SaveFeatureFile(FilterIndex, outputClass, Me) = True Then

            Me.txtResult.Text = outputClass.fullName

        Else
            Me.txtResult.Text = String.Empty
        End If

        SetButtonsPagina2()

        Return

    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is set; either missing
    ''' disables it.
    ''' </summary>
    Private Sub SetButtonsPagina2()

        Dim result1 As String = String.Empty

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
#End Region
    Private Sub txtField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceBox.KeyPress
        ' A True result from CheckNumber marks the key as handled, so that character is not typed.
        e.Handled = App.NativeMethods.CheckNumber(CType(sender, TextBox), e.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Finish needs a selected layer and non-empty tolerance text; only emptiness is checked here,
    ''' and the text is converted on Finish.
    ''' </summary>
    Private Sub SetButtonsPage5()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If

        If Me.ToleranceBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Return
        Else
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If


    End Sub
    ''' <summary>
    ''' Every edit of the tolerance re-evaluates the Finish button.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToleranceBox.TextChanged
        SetButtonsPage5()
    End Sub
End Class

End Namespace
