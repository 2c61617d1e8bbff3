' A wizard form that thins a point feature layer from the map using a distance tolerance, with an
' optional backlink field, and adds the result to the focused map. The constructor fills the layer
' combo box. Choosing a layer sets the largest allowed tolerance, lists its numeric fields and
' enables Next once an output location has been picked. The tolerance check controls Finish. The
' finish handler checks the input, calls the thinning routine, adds the new feature class to the
' map and logs each outcome before closing the form.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

Namespace JalneVik
Public Class ThinPointsWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output location filled in by the output picker. Its full name is copied into txtResult, and
    ''' the finish handler reads it for the replace check.
    ''' </summary>
    Dim gpResultLocation As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Smaller side of the selected layer's extent. It caps the tolerance at one fifth of this
    ''' value and stays 0 until a layer with a non-empty extent is chosen.
    ''' </summary>
    Dim myMaxDistance As Double

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim layerNames As New Collection
        Dim lstStr As String
        Dim mIndex As Integer
        ' The resource string is passed unchanged as the filter for which feature layers are
        ' listed.
        lstStr = App.ResourceLoader.GetString(16459)
        layerNames = App.LayerLookup.ListValidFeatureLayers(lstStr)
        ' A Nothing result and an empty collection both show the same warning and close the form
        ' before any control is used.
        If layerNames Is Nothing Then
            Dim rax As MsgBoxResult = MsgBox(My.Resources.StartEditingAndValidLayer, MsgBoxStyle.OkOnly, My.Resources.msgNoValidData)
            Me.Close()
            Exit Sub
        Else
            If layerNames.Count = 0 Then
                Dim rax As MsgBoxResult = MsgBox(My.Resources.StartEditingAndValidLayer, MsgBoxStyle.OkOnly, My.Resources.msgNoValidData)
                Me.Close()
                Exit Sub
            End If
            ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
            For mIndex = 1 To layerNames.Count
                Dim oo As Integer = cmbLay.Items.Add(layerNames.Item(mIndex))
            Next
            ' The tolerance page reuses the layer page help text, which the tolerance check later
            ' restores after a warning.
            LayerPage.HelpText = My.Resources.labHelpText
            TolerancePage.HelpText = LayerPage.HelpText
        End If

    End Sub

    'Keyboard Functions
    Private Sub Form1_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the same help topic as the wizard's Help button.
            App.HelpNative.ShowHTMLHelpTopic(Me.Handle.ToInt32, "7043_Arc_Toolbox.chm::/idh_GeoWizThinPoints.htm")
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowHTMLHelpTopic(Me.Handle.ToInt32, "7043_Arc_Toolbox.chm::/idh_GeoWizThinPoints.htm")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' The form closes only when the user answers Yes; any other answer leaves the wizard open.
        Dim rax As MsgBoxResult = MsgBox(My.Resources.ExitTool, MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Resources.msgCancelImport)
        If rax <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Moving past the tolerance page runs the tolerance check again, so Finish reflects the
        ' current text even if it has not been edited.
        If page Is TolerancePage Then
            textbox1_TextChanged()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole job: replace check, tolerance parsing, name and feature count checks,
    ''' thinning, adding the map layer and logging. Each early exit closes the form except the
    ''' replace check, which leaves the wizard open so a new output can be chosen.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = App.AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Try
            'Do all the needed work on this step
            Dim resTxt As String
            Dim lyrNam As String
            Dim outNam As String
            Dim resNam As String


            resTxt = Me.Text

            lyrNam = cmbLay.Text


            outNam = gpResultLocation.fullName

            ' When replacing, the target must already exist; otherwise a red message is shown and
            ' the output name is cleared.
            If gpResultLocation.classReplace = True Then
                If App.AppContext.DoesFeatureClassExist(gpResultLocation.locationPath, gpResultLocation.baseName, gpResultLocation.locationCategory) = False Then
                    MainWizard.labDescription.Text = My.Resources.UpdateCategory1 & gpResultLocation.fullName & My.Resources.UpdateCategory2
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            Dim fldName As String = lstFields.Text
            Dim myBackTolerance As Double = Convert.ToDouble(ToleranceTextBox.Text)

            resTxt = Me.Text


            lyrNam = cmbLay.Text

            ' The output name is taken from txtResult, which holds the full name chosen in the
            ' picker.
            outNam = txtResult.Text

            Dim createBack As Boolean = BackLinkCheckBox.Checked

            'instance the wait form
            Dim resForm As New App.ResultLogoForm
            Dim errString As String = String.Empty

            resForm.Text = resTxt

            Dim resFClass As IFeatureClass = Nothing
            Dim inLayer As IFeatureLayer = App.LayerLookup.ReturnLayerByName(lyrNam)
            Dim inFClass As IFeatureClass = inLayer.FeatureClass
            If App.KeyTable.ValidateName(inFClass, errString, Nothing) = False Then
                resForm.ResultLabel.Text = errString
                resForm.StartPosition = FormStartPosition.Manual
                ' The error dialog is placed 20 pixels above and to the left of the wizard, while
                ' the final result dialog uses the wizard's exact position.
                resForm.Left = Me.Left - 20
                resForm.Top = Me.Top - 20
                resForm.Owner = Owner
                resForm.ShowDialog()
                resForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            resNam = My.Resources.DuplicateMergeGDB
            Dim bl As Boolean = App.DialogHelper.AddLogMessage(resNam, resTxt, True)
            ' The input feature count, together with the value 100, is checked before any output
            ' is created; on failure a warning is logged and the form closes.
            If Not App.KeyTable.ValidateFeatCount(App.KeyTable.ReturnFeatCount(100, inFClass.FeatureCount(Nothing))) Then
                Dim deletedIn As Boolean = App.NativeMethods.DeleteGPFeatureClass(resTxt)
                resNam = My.Resources.WarnEmptyInput
                Dim blTemp As Boolean = App.DialogHelper.AddLogMessage(resNam, resTxt, True)
                App.DialogHelper.AddLogMessage(My.Resources.SummaryOut, "", False)
                resForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Passes the parsed tolerance, the backlink flag and the chosen numeric field name to
            ' the thinning routine. A Nothing result counts as failure.
            resFClass = App.OutputBuilder.after10231_CreateThinPoints(inFClass, outNam, myBackTolerance, createBack, fldName)
            If Not (resFClass Is Nothing) Then
                App.LayerLookup.MxDocumentAddLayer(resFClass, pMap)

                resForm.ResultLabel.Text = My.Resources.DataExportedToGDB
                resNam = My.Resources.WarnEmptyInput
                App.DialogHelper.AddLogMessage(resNam, resTxt, True)
                resNam = My.Resources.SummaryOut
                App.DialogHelper.AddLogMessage(resNam, "", False)
            Else
                ' errString is filled only by the name check above, so the generic output error
                ' text is shown unless that check wrote a message.
                If errString = String.Empty Then
                    resForm.ResultLabel.Text = My.Resources.ErrOuputGDB
                Else
                    resForm.ResultLabel.Text = errString
                End If
                resNam = My.Resources.StackOut
                App.DialogHelper.AddLogMessage(resNam, resTxt, True)
                resNam = My.Resources.SummaryOut
                App.DialogHelper.AddLogMessage(resNam, "", False)
            End If
            resForm.StartPosition = FormStartPosition.Manual
            resForm.Left = Me.Left
            resForm.Top = Me.Top
            resForm.Owner = Me.Owner
            Dim reswait As DialogResult = resForm.ShowDialog()
            resForm.Dispose()


            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception in the steps above is logged as a failure with a summary line and
            ' shown as a message, and the wizard stays open.
            App.DialogHelper.AddLogMessage(My.Resources.StackOut, Me.Text, True)
            App.DialogHelper.AddLogMessage(My.Resources.SummaryOut, "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Picking a layer sets the reference distance, shows the result controls and fills the
    ''' backlink field list. Any exception is shown in a message, leaving the previous state.
    ''' </summary>
    Private Sub cmbRefLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Try
            Dim fl As IFeatureLayer
            Dim inFClass As IFeatureClass
            Dim inDataset As IGeoDataset
            Dim inSpatRef As ISpatialReference
            Dim inEnvelope As IEnvelope

            fl = App.LayerLookup.ReturnLayerByName(cmbLay.Text)
            inFClass = fl.FeatureClass
            inDataset = inFClass
            inSpatRef = inDataset.SpatialReference

            inEnvelope = inDataset.Extent
            If Not inEnvelope Is Nothing Then
                If Not inEnvelope.IsEmpty Then
                    ' Picks the shorter side of the extent. For example, an extent 1000 wide and
                    ' 400 high gives 400, so tolerances above 80 are rejected.
                    If inEnvelope.Width > inEnvelope.Height Then
                        myMaxDistance = inEnvelope.Height
                    Else
                        myMaxDistance = inEnvelope.Width
                    End If
                    cmdResultShape.Visible = True
                    txtResult.Visible = True
                    labS1.Visible = True
                    SuggestOutputFeatureClassUsingInput(cmbLay.Text)
                    EnableDisableLogic()
                Else
                    Dim rax As MsgBoxResult = MsgBox(My.Resources.WarnNoXYData)
                End If
            Else
                Dim rax As MsgBoxResult = MsgBox(My.Resources.WarnNoXYData)
            End If
            ' The units label is updated even when the extent warning was shown, as long as the
            ' spatial reference was read.
            Dim lSR As String
            lSR = App.NativeMethods.returnStringSR(inSpatRef)
            UnitsLabel.Text = lSR

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim resName As String
        ' Without a layer selection the picker is not opened, because the output location depends
        ' on the input.
        If cmbLay.SelectedIndex < 0 Then
            Dim myMsg As MsgBoxResult = MsgBox(My.Resources.SpecifiInputFC, MsgBoxStyle.OkOnly, My.Resources.msgImport)
            Exit Sub
        End If

        resName = My.Resources.PtShapeResultName
        ' On a cancelled or failed pick the output text is cleared, which keeps Next disabled.
        Dim bl As Boolean = App.AppContext.pickFileAlter(resName, gpResultLocation, Me)
        If bl = True Then
            txtResult.Text = gpResultLocation.fullName
        Else
            txtResult.Text = String.Empty
        End If

        EnableDisableLogic()

    End Sub

    ''' <summary>
    ''' Next on the current page is enabled only when a layer is selected and an output name is
    ''' present.
    ''' </summary>
    Private Sub EnableDisableLogic()

        Dim myErrString As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub ToleranceTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim keyChr As Char
        Dim myBox As TextBox
        myBox = eventSender
        keyChr = eventArgs.KeyChar
        ' The return value of DoubleOnly becomes Handled, so a True result discards the typed
        ' character.
        eventArgs.Handled = App.NativeMethods.DoubleOnly(myBox, keyChr, False)
    End Sub

    Private Sub ToleranceTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceTextBox.TextChanged
        textbox1_TextChanged()
    End Sub

    ''' <summary>
    ''' Finish is enabled only for numeric text that is not above one fifth of myMaxDistance. Zero
    ''' or negative values pass this test. With myMaxDistance 400, a value of 80 passes and 80.5
    ''' fails. Before a layer sets the maximum, any positive value fails.
    ''' </summary>
    Private Sub textbox1_TextChanged()

        If IsNumeric(ToleranceTextBox.Text) = True Then
            ' The string is converted to Double implicitly; IsNumeric above guards this
            ' conversion.
            Dim myTolerance As Double = ToleranceTextBox.Text
            If myTolerance > 0 Then
                If myTolerance > (myMaxDistance / 5.0) Then
                    MainWizard.labDescription.Text = My.Resources.BigToleranceToBacklinks

                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        Else
            ' Non-numeric text, including an empty box, disables Finish without changing the
            ' description text.
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Clears any earlier red warning by restoring the page help text and the default text
        ' color.
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Despite its name, this fills lstFields with the numeric fields of the named layer, offered
    ''' as the backlink field choice.
    ''' </summary>
    Private Sub SuggestOutputFeatureClassUsingInput(ByVal inputFClass As String)
        Dim fLayer As IFeatureLayer
        Dim iNum As Integer
        Dim fld As IField = Nothing
        fLayer = App.LayerLookup.ReturnLayerByName(inputFClass)
        Dim flds As IFields
        Dim fClass As IFeatureClass = fLayer.FeatureClass
        flds = fClass.Fields
        ' The layer lookup above sits outside this Try, so its errors reach the caller, while
        ' errors during filling are swallowed and may leave the list partly filled.
        Try
            lstFields.Items.Clear()
            For iNum = 0 To flds.FieldCount - 1
                fld = flds.Field(iNum)
                ' Accepts only double, integer, single and small integer fields; every other field
                ' type is skipped.
                If fld.Type = esriFieldType.esriFieldTypeDouble Or _
                       fld.Type = esriFieldType.esriFieldTypeInteger Or _
                       fld.Type = esriFieldType.esriFieldTypeSingle Or _
                       fld.Type = esriFieldType.esriFieldTypeSmallInteger Then
                    Dim dumint As Integer = lstFields.Items.Add(fld.Name)
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
    End Sub

End Class
End Namespace
