' Runs a two-page wizard that takes a feature layer from the map and a chosen output class, then
' calls App.Interpolator.AnalyzeTIN to build an output feature class with the checked options
' (elevation, slope, aspect, hillshade, area) and adds it to the focus map. The constructor fills
' the layer list. Choosing a layer and an output governs Next, while the check boxes and angle
' boxes govern Finish. outputTarget is filled by cmdResultShape_Click and read in
' MainWizard_FinishClick, so an output must be picked before Finish. Finish closes the wizard on
' every path except a failed class replacement or a caught exception.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Namespace JalneVik
Public Class AnalizeTINWizard

    ''' <summary>
    ''' Set by SelectOutputClass in cmdResultShape_Click. MainWizard_FinishClick reads its fullName,
    ''' classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private outputTarget As App.AppContext.DatasetNameInfo
    Private spareTarget As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' Builds the form and loads the layer combo. If the lookup gives no names, the user is told
    ''' and the form closes before any help text is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Lets pending window messages be processed before the designer controls are created.
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim layerIndex As Integer
        Dim layerNames As New Collection
        ' The lookup's result replaces the Collection created above. A Nothing result and an empty
        ' one get the same message and the same early close.
        layerNames = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(9171))
        If layerNames Is Nothing Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        ' Visual Basic Collection items are indexed from 1, hence 1 To Count.
        For layerIndex = 1 To layerNames.Count

            LayerComboBox.Items.Add(layerNames.Item(layerIndex))
        Next

        FirstPage.HelpText = App.ResourceLoader.ane(311806)
        ' Both pages share one help text.
        SecondPage.HelpText = FirstPage.HelpText
    End Sub

#Region " Generic Form Procedures "
    ''' <summary>
    ''' F1 opens the same help topic as the Help button. ShowHelp is given the window handle
    ''' converted to an Integer.
    ''' </summary>
    Private Sub AnalizeTINWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = e.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Dim myHelpHandle As System.IntPtr = Me.Handle
            Dim myHelpHandleInt32 As Integer = myHelpHandle.ToInt32()
            Dim myHelpStr As String = App.ResourceLoader.ane(311777)
            App.HelpNative.ShowHelp(myHelpHandleInt32, myHelpStr)
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim myHelpHandle As System.IntPtr = Me.Handle
        Dim myHelpHandleInt32 As Integer = myHelpHandle.ToInt32()
        Dim myHelpStr As String = App.ResourceLoader.ane(311777)
        App.HelpNative.ShowHelp(myHelpHandleInt32, myHelpStr)
    End Sub

    ''' <summary>
    ''' Closes only on a Yes answer; any other answer leaves the wizard as it was.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim answer As MsgBoxResult
        answer = MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, App.ResourceLoader.ane(203440))
        If answer <> MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Finish is recomputed only when the page passed by the event is SecondPage.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal wp As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If wp Is SecondPage Then
            UpdateFinishButton()
        End If
    End Sub

    ''' <summary>
    ''' Works in a fixed order: optional deletion of the class to replace, reading the options, the
    ''' two checks on the input class, then AnalyzeTIN, adding its result to the map and showing the
    ''' result form. Any exception, such as an angle that does not parse, is shown in a message box
    ''' and the wizard stays open.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim arcApp As ESRI.ArcGIS.Framework.IApplication
        arcApp = App.AppContext.MxApplication
        Dim mxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = arcApp.Document
        Dim LcMap As ESRI.ArcGIS.Carto.IMap = mxDoc.FocusMap
        Try
            Dim wizardName As String = Me.Text
            Dim sourceLayerName As String = LayerComboBox.Text
            Dim outputName As String = outputTarget.fullName
            Dim classReplace As Boolean = outputTarget.classReplace
            ' When the output replaces an existing class, DeleteExistingClass must succeed first. On failure the
            ' description turns red, the output path is cleared and the wizard stays open.
            If classReplace Then
                If Not App.AppContext.DeleteExistingClass(outputTarget.locationPath, outputTarget.baseName, outputTarget.locationCategory) Then
                    MainWizard.labDescription.Text = App.ResourceLoader.ane(203465) & outputTarget.fullName & App.ResourceLoader.ane(203500)
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' Each flag goes straight to AnalyzeTIN. UpdateFinishButton keeps Finish disabled
            ' while all five are clear.
            Dim doElevation As Boolean = ElevationCheckBox.Checked
            Dim doSlope As Boolean = SlopeCheckBox.Checked
            Dim doAspect As Boolean = AspectCheckBox.Checked
            Dim doHill As Boolean = HillCheckBox.Checked
            Dim doArea As Boolean = AreaCheckBox.Checked
            ' Both angles are parsed only when hillshade is checked, using the current culture.
            ' Text that does not parse throws, and the Catch reports it in a message box.
            Dim azimuth As Double
            ' With hillshade off, azimuth and altitude keep their default of 0 and are still
            ' passed to AnalyzeTIN.
            Dim altitude As Double
            If doHill Then
                azimuth = Convert.ToDouble(AzimuthTextBox.Text)
                altitude = Convert.ToDouble(AltitudeTextBox.Text)
            End If
            Dim errorMessage As String = String.Empty

            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = wizardName
            Dim LcOutFc As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim LcInFc As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim LcInLay As ESRI.ArcGIS.Carto.IFeatureLayer
            ' The input layer is looked up again by the combo text, so it is the layer named when
            ' Finish is clicked.
            LcInLay = App.LayerLookup.GrabLayer(sourceLayerName)
            LcInFc = LcInLay.FeatureClass
            ' Proceed to calculations
            If Not App.KeyTable.ew(LcInFc, errorMessage, Nothing) Then
                ' On this path the result form shows the text left in errorMessage. It is placed
                ' 20 pixels up and left of the wizard, so a wizard at (300, 200) puts it at (280,
                ' 180). The wizard closes once the form is dismissed.
                resultForm.ResultLabel.Text = errorMessage
                resultForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                resultForm.Left = Me.Left - 20
                resultForm.Top = Me.Top - 20
                resultForm.Owner = Me.Owner
                Dim dlgResult As System.Windows.Forms.DialogResult
                dlgResult = resultForm.ShowDialog
                resultForm.Dispose()
                Me.Close()
                Finalize()
                Exit Sub
            Else
                ' ShowMessage is called with the wizard title and True before the feature-count
                ' check.
                Dim statusKey As String = App.ResourceLoader.ane(155480)
                Dim flagValue As Boolean = True
                If App.DialogHelper.ShowMessage(statusKey, wizardName, flagValue) Then
                End If

                ' fc receives 100 and the input's feature count, and gc receives fc's result. When
                ' gc returns False, ht is called with the wizard title, two messages are shown and
                ' the wizard closes without running the analysis.
                If Not App.KeyTable.gc(App.KeyTable.fc(100, LcInFc.FeatureCount(Nothing))) Then
                    Dim stopResult As Boolean = App.NativeMethods.ht(wizardName)
                    statusKey = App.ResourceLoader.ane(54127)
                    flagValue = True
                    If App.DialogHelper.ShowMessage(statusKey, wizardName, flagValue) Then
                    End If
                    App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)

                    resultForm.Dispose()
                    Me.Close()
                    Finalize()
                    Exit Sub
                End If

                ' A Nothing return is handled as a failed model run in the Else branch below.
                LcOutFc = App.Interpolator.AnalyzeTIN(LcInFc, outputName, doElevation, doSlope, doAspect, doHill,
                                       azimuth, altitude, doArea, Nothing, False)
                If Not LcOutFc Is Nothing Then
                    ' The new class goes into the focus map read at the start of this method. Two
                    ' messages follow: one with the wizard title and True, one with an empty
                    ' string and False.
                    App.LayerLookup.AddFeatureClassToMap(LcOutFc, LcMap)
                    resultForm.ResultLabel.Text = App.ResourceLoader.ane(137087)
                    statusKey = App.ResourceLoader.ane(54127)
                    flagValue = True
                    If App.DialogHelper.ShowMessage(statusKey, wizardName, flagValue) Then
                    End If

                    statusKey = App.ResourceLoader.ane(54036)
                    Dim logFilePath As String = ""
                    flagValue = False
                    If App.DialogHelper.ShowMessage(statusKey, logFilePath, flagValue) Then
                    End If

                Else ' Error in model
                    ' errorMessage was last written by the ew call. When it is empty, a generic
                    ' resource text is shown instead.
                    If errorMessage = String.Empty Then
                        resultForm.ResultLabel.Text = App.ResourceLoader.ane(203690)
                    Else
                        resultForm.ResultLabel.Text = errorMessage
                    End If

                    statusKey = App.ResourceLoader.ane(54021)
                    flagValue = True
                    If App.DialogHelper.ShowMessage(statusKey, wizardName, flagValue) Then
                    End If

                    statusKey = App.ResourceLoader.ane(54036)
                    Dim logFilePath As String = ""
                    flagValue = False
                    App.DialogHelper.ShowMessage(statusKey, logFilePath, flagValue)
                End If

                ' Unlike the early failure path, the result form here opens at the wizard's own
                ' position and with the wizard's owner.
                resultForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                resultForm.Left = Me.Left
                resultForm.Top = Me.Top
                resultForm.Owner = Me.Owner
                Dim dlgResult As System.Windows.Forms.DialogResult
                dlgResult = resultForm.ShowDialog()
                resultForm.Dispose()
                Me.Close()
                Finalize()
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Picking a layer reveals the output controls, then re-checks Next.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        ResultPromptLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim LcInFc As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim LcInLay As ESRI.ArcGIS.Carto.IFeatureLayer
        LcInLay = App.LayerLookup.GrabLayer(LayerComboBox.Text)
        LcInFc = LcInLay.FeatureClass
        Dim inputGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = LcInFc
        Dim SREF As ESRI.ArcGIS.Geometry.ISpatialReference2 = inputGeoDataset.SpatialReference
        UpdateNextButton()
    End Sub

    ''' <summary>
    ''' An output can be chosen only after a layer is selected. Otherwise a message is shown and
    ''' outputTarget is left as it was.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim resS As MsgBoxResult
        If LayerComboBox.SelectedIndex < 0 Then
            resS = MsgBox(App.ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(148))
            Exit Sub
        End If
        Dim prompt As String = App.ResourceLoader.ane(203880)
        ' SelectOutputClass fills outputTarget. A False return clears the path box, which keeps
        ' Next disabled.
        If App.AppContext.SelectOutputClass(prompt, outputTarget, Me) Then
            txtResult.Text = outputTarget.fullName
        Else
            txtResult.Text = String.Empty
        End If

        UpdateNextButton()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is shown. It acts on
    ''' whichever page is current.
    ''' </summary>
    Private Sub UpdateNextButton()
        Dim emptyText As String = String.Empty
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
    ''' Setting Handled to True suppresses the typed character, so a key is dropped whenever
    ''' FilterNumericKey returns True.
    ''' </summary>
    Private Sub AzimuthTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AzimuthTextBox.KeyPress
        e.Handled = App.NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub AltitudeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AltitudeTextBox.KeyPress
        e.Handled = App.NativeMethods.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish needs a selected layer, at least one option and, with hillshade on, non-empty text in
    ''' both angle boxes. Each failing test disables Finish and returns early. For example,
    ''' hillshade alone with azimuth 315 and an empty altitude gives False. Text that is not empty
    ''' but does not parse still enables Finish; the conversion in MainWizard_FinishClick then
    ''' throws and is reported.
    ''' </summary>
    Private Sub UpdateFinishButton()
        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If
        If Not (ElevationCheckBox.Checked Or SlopeCheckBox.Checked Or AspectCheckBox.Checked Or HillCheckBox.Checked Or AreaCheckBox.Checked) Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If
        If HillCheckBox.Checked Then
            If AzimuthTextBox.Text = String.Empty Or AltitudeTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False
                Return
            End If
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' The angle group is visible only while hillshade is checked. Finish is re-checked because the
    ''' angle boxes now count.
    ''' </summary>
    Private Sub HillCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HillCheckBox.CheckedChanged
        If HillCheckBox.Checked = True Then
            HillGroupBox.Visible = True
        Else
            HillGroupBox.Visible = False
        End If
        UpdateFinishButton()
    End Sub

    ''' <summary>
    ''' Each option change re-runs the Finish check so the button follows the current choices.
    ''' </summary>
    Private Sub ElevationCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElevationCheckBox.CheckedChanged
        UpdateFinishButton()
    End Sub

    Private Sub SlopeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SlopeCheckBox.CheckedChanged
        UpdateFinishButton()
    End Sub

    Private Sub AspectCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AspectCheckBox.CheckedChanged
        UpdateFinishButton()
    End Sub

    Private Sub AreaCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AreaCheckBox.CheckedChanged
        UpdateFinishButton()
    End Sub

    ''' <summary>
    ''' Editing either angle re-runs the Finish check, since empty angle text disables Finish while
    ''' hillshade is on.
    ''' </summary>
    Private Sub AzimuthTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AzimuthTextBox.TextChanged
        UpdateFinishButton()
    End Sub

    Private Sub AltitudeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AltitudeTextBox.TextChanged
        UpdateFinishButton()
    End Sub

#End Region

End Class
End Namespace
