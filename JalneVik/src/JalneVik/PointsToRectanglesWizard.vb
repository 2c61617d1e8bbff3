' Runs a three-page wizard that builds a rectangle feature class around each point of a chosen
' layer and adds the result to the focused map. The layer page fills the field lists and asks for
' an output name, which is held in currentResultItem. WidthOptionChanged checks width and height,
' and AngleOptionChanged checks angle; each switches the wizard's Next or Finish button on only
' when its inputs are usable. On Finish, the class may be deleted first for replacement, the
' layer's class is checked, and each size or angle is read as a field name or a fixed number.
' These go to OutputBuilder.RectanglesAroundPoints, and the outcome is shown in a ResultLogoForm
' before the wizard closes.
Imports App
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.Location
Imports NorlaTro
Imports System.Runtime.InteropServices

Namespace JalneVik
Public Class PointsToRectanglesWizard
    ''' <summary>
    ''' Output target set only by cmdResultShape_Click through AppContext.SelectOutputClass;
    ''' WizardPage_FinishClick reads its fullName, classReplace and location members. Next on the
    ''' layer page stays disabled while txtResult is empty, and txtResult is filled only from this
    ''' item.
    ''' </summary>
    Private currentResultItem As AppContext.DatasetNameInfo

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim iIndex As Integer
        Dim pLayers As New Collection
        ' The result is a VB Collection, so it is indexed from 1, which is why the loop below runs
        ' from 1 to Count.
        pLayers = LayerLookup.GetLayerNames(ResourceLoader.ane(16459))

        ' A missing list and an empty list get the same message and close the wizard before any
        ' page is filled.
        If pLayers Is Nothing Then
            MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        If pLayers.Count = 0 Then
            MsgBox(ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If

        For iIndex = 1 To pLayers.Count
            cmbLay.Items.Add(pLayers(iIndex))
        Next

        ' All three pages share one help text, which the validation routines copy back into
        ' labDescription after a successful check.
        LayerPage.HelpText = ResourceLoader.ane(268867)
        SizePage.HelpText = LayerPage.HelpText
        AnglePage.HelpText = LayerPage.HelpText
    End Sub

    Private Sub InputForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 and the wizard's Help button open the same help topic for this window.
            HelpNative.ShowHelp(Me.Handle.ToInt32(), "PointsToRectanglesWizard.htm")
        End If
    End Sub

    Private Sub PointsToRectanglesWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32(), "PointsToRectanglesWizard.htm")
    End Sub

    Private Sub WizardPage1_CancelClick() Handles MainWizard.CancelClick
        ' Only an explicit Yes closes the wizard; No leaves every entered value in place.
        Dim answer As MsgBoxResult = MsgBox("Do you wish to  cancel ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Cancel")
        If answer <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        ' Exit
        Me.Close()
    End Sub

    Private Sub WizardPage_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' Leaving a page reruns the validation for the inputs its controls hold, so the button
        ' state reflects values entered before the page was shown.
        If currentPage Is SizePage Then
            ' synch second step
            WidthOptionChanged()

        ElseIf currentPage Is AnglePage Then
            ' Last step initialization
            AngleOptionChanged()
        End If

    End Sub

    Private Sub WizardPage_FinishClick() Handles MainWizard.FinishClick
        Dim pMxdoc As IMxDocument
        Dim pApp As IApplication
        pApp = CType(AppContext.MxApplication, IApplication)
        pMxdoc = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxdoc.FocusMap

        Try

            ''''''''''''''''''''''
            'Initialize variables
            ''''''''''''''''''''''
            Dim title As String = Me.Text
            Dim strcmb As String = cmbLay.Text

            Dim sOutputName As String
            ' No null check is made here, so the wizard relies on the Next gating to ensure an
            ' output was picked. Any exception in this block is caught below and shown in a
            ' message box.
            sOutputName = currentResultItem.fullName

            ''''''''''''''''''''''
            'Validations
            ''''''''''''''''''''''
            If currentResultItem.classReplace Then
                ' Replacement deletes the existing class before anything else is read. If the
                ' delete fails, the error is shown in red and the wizard stays open; the cleared
                ' txtResult forces a new output choice.
                If Not AppContext.DeleteExistingClass(currentResultItem.locationPath, currentResultItem.baseName, currentResultItem.locationCategory) Then
                    Me.MainWizard.labDescription.Text = "Workspace '" & currentResultItem.fullName & "' doesnt exists"
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ''''''''''''''''''''''
            'READ SECOND STEP
            ''''''''''''''''''''''

            ' INPUT ANGLE
            Dim inputMode As String = String.Empty
            ' Each input is either a field name (box checked: the combo text is used and the
            ' number stays 0) or a fixed number (box unchecked: the mode string is empty). The
            ' callee gets both forms plus the flag. CDbl throws on text it cannot parse, which
            ' lands in the Catch.
            Dim bIsAngleField As Boolean = AngleCheckBox.Checked
            Dim dInputAngle As Double = 0
            If bIsAngleField Then
                inputMode = AngleComboBox.Text
            Else
                inputMode = String.Empty
                dInputAngle = CDbl(AngleTextBox.Text)
            End If

            ' INPUT WIDTH
            Dim widthMode As String = String.Empty
            ' Width and height must be above zero to get past validation, so a text of "2.5"
            ' reaches this point, while "0" never enables Next.
            Dim bIsWidthField As Boolean = WidthCheckBox.Checked()
            Dim dInputWidth As Double = 0
            If bIsWidthField Then
                widthMode = WidthComboBox.Text
            Else
                widthMode = String.Empty
                dInputWidth = CDbl(WidthTextBox.Text)
            End If

            ' INPUT HEIGHT
            Dim heightMode As String = String.Empty
            Dim bIsHeightField As Boolean = HeightCheckBox.Checked
            Dim dInputHeight As Double = 0
            If bIsHeightField Then
                heightMode = HeightComboBox.Text
            Else
                heightMode = String.Empty
                dInputHeight = CDbl(HeightTextBox.Text)
            End If

            ' Location
            Dim locationMode As String = String.Empty
            ' locationMode is the caption of the checked radio button ("LL", "UL", "UR", "LR" or
            ' "Center"), so renaming a caption changes the value passed to OutputBuilder.RectanglesAroundPoints.
            ' Center is checked in the designer, so one option is normally set.
            If LocationOption0.Checked Then
                ' The first checked option wins; if none were checked, locationMode would stay
                ' empty.
                locationMode = LocationOption0.Text
            ElseIf LocationOption1.Checked Then
                locationMode = LocationOption1.Text
            ElseIf LocationOption2.Checked Then
                locationMode = LocationOption2.Text
            ElseIf LocationOption3.Checked Then
                locationMode = LocationOption3.Text
            ElseIf LocationOption4.Checked Then
                locationMode = LocationOption4.Text
            End If

            ''''''''''''''''''''''
            'MAKE FIELD VALIDATION
            ''''''''''''''''''''''
            Dim sMsg As String = String.Empty

            ' One result form reports every outcome below. It is positioned manually relative to
            ' this wizard and owned by the wizard's owner.
            Dim frm As New ResultLogoForm
            frm.Text = title
            Dim pOutputFeatureClass As IFeatureClass = Nothing
            Dim pLayer As IFeatureLayer = LayerLookup.GrabLayer(strcmb)
            Dim pFInputClass As IFeatureClass = pLayer.FeatureClass

            ' sMsg is passed by reference, so on failure it holds the text shown here. The wizard
            ' then closes without building anything, and the result form opens 20 pixels up and
            ' left of the wizard.
            If Not KeyTable.ew(pFInputClass, sMsg, Nothing) Then

                frm.ResultLabel.Text = sMsg
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Me.Owner
                Call frm.ShowDialog()
                frm.Dispose()
                Me.Close()
                Me.Finalize()

                Exit Sub
            End If

            ''''''''''''''''''''''
            'PROCESS
            ''''''''''''''''''''''

            DialogHelper.ShowMessage(ResourceLoader.ane(155480), title, True)

            ' If this check fails, the wizard closes without calling the builder. After the first
            ' progress message, every path, including the Catch, ends with a ShowMessage call that
            ' passes an empty title and False.
            If Not KeyTable.gc(KeyTable.fc(100, pFInputClass.FeatureCount(Nothing))) Then

                NativeMethods.ht(title)
                DialogHelper.ShowMessage(ResourceLoader.ane(54127), title, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Everything gathered above goes through in one call. A Nothing result is treated as
            ' failure and is not treated as an exception.
            pOutputFeatureClass = OutputBuilder.RectanglesAroundPoints(pFInputClass, sOutputName, dInputWidth, bIsWidthField, widthMode, dInputHeight, bIsHeightField, heightMode, dInputAngle, bIsAngleField, inputMode, locationMode)

            'PROCESS
            If Not pOutputFeatureClass Is Nothing Then

                ' The new class is added to the map taken from the document's FocusMap at the
                ' start of this handler.
                LayerLookup.AddFeatureClassToMap(pOutputFeatureClass, pMap)

                frm.ResultLabel.Text = ResourceLoader.ane(137087)
                DialogHelper.ShowMessage(ResourceLoader.ane(54127), title, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            Else

                ' sMsg is only filled by the earlier check, which passed on this path, so it is
                ' usually empty and a generic text is used instead.
                If sMsg = String.Empty Then
                    frm.ResultLabel.Text = ResourceLoader.ane(203690)
                Else
                    frm.ResultLabel.Text = sMsg
                End If
                DialogHelper.ShowMessage(ResourceLoader.ane(54021), title, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            End If

            'END PROCESS   

            frm.StartPosition = FormStartPosition.Manual
            ' On the normal paths the result form is aligned with the wizard's top-left corner,
            ' unlike the offset used for a failed input check. The wizard closes once the dialog
            ' is dismissed.
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Me.Owner
            Call frm.ShowDialog()
            frm.Dispose()
            Me.Close()
            Me.Finalize()

            Exit Sub
        Catch ex As Exception
            ' An exception leaves the wizard open with its values, so the user can correct an
            ' entry such as unparsable text and press Finish again.
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

#Region "Layers management"

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFC As IFeatureClass
        Dim pLayer As IFeatureLayer
        Dim pFds As IGeoDataset
        Dim pSpatRef As ISpatialReference

        ' The units label comes from the layer's spatial reference, so numeric widths and heights
        ' are read in those units.
        pLayer = LayerLookup.GrabLayer(cmbLay.Text)
        pFC = pLayer.FeatureClass
        pFds = CType(pFC, IGeoDataset)
        pSpatRef = pFds.SpatialReference

        UnitsLabel.Text = NativeMethods.GetUnits(pSpatRef)

        ' The output controls stay hidden until a layer is chosen, and a layer change does not
        ' clear an output already picked.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        ' The field lists must be rebuilt before Next is re-evaluated, so that field choices
        ' belong to the newly selected layer.
        ActivateLayerName(cmbLay.Text)
        LayerSelectionChanged()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The output dialog needs a selected layer first; without one it exits before touching
        ' currentResultItem.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Select a point feature class.", MsgBoxStyle.OkOnly, ResourceLoader.ane(148))
            Exit Sub
        End If

        ' If the dialog is cancelled, txtResult is emptied, so LayerSelectionChanged disables Next
        ' even when an earlier name was chosen.
        If AppContext.SelectOutputClass("Recentered point feature class name", currentResultItem, Me) Then
            txtResult.Text = currentResultItem.fullName
        Else
            txtResult.Text = String.Empty
        End If
        LayerSelectionChanged()
    End Sub

    ''' <summary>
    ''' Next on the current page is enabled only when both a layer and an output name are present;
    ''' either missing disables it.
    ''' </summary>
    Private Sub LayerSelectionChanged()
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True

    End Sub

#End Region

    ''''''''''''''''''''''''''''''''''''''''''''''
    ''Second Step
    ''''''''''''''''''''''''''''''''''''''''''''''
#Region "Second Step"

    ''' <summary>
    ''' Exactly one of the combo box and the text box is visible, matching which one
    ''' WizardPage_FinishClick reads for the width.
    ''' </summary>
    Private Sub Option_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WidthCheckBox.CheckedChanged
        If WidthCheckBox.Checked Then
            WidthComboBox.Visible = True
            WidthTextBox.Visible = False
        Else
            WidthComboBox.Visible = False
            WidthTextBox.Visible = True
        End If
        WidthOptionChanged()
    End Sub

    ''' <summary>
    ''' Toggles the angle input between field mode and value mode, like the width and height check
    ''' boxes.
    ''' </summary>
    Private Sub Option_CheckedChanged1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AngleCheckBox.CheckedChanged
        If AngleCheckBox.Checked Then
            AngleComboBox.Visible = True
            AngleTextBox.Visible = False
        Else
            AngleComboBox.Visible = False
            AngleTextBox.Visible = True
        End If
        AngleOptionChanged()
    End Sub

    Private Sub txtWidth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WidthTextBox.KeyPress
        Dim textBox As TextBox = CType(eventSender, TextBox)
        ' Setting Handled to True swallows the key, so FilterNumericKey decides which characters
        ' can reach the text box.
        eventArgs.Handled = NativeMethods.FilterNumericKey(textBox, eventArgs.KeyChar, False)
    End Sub

    Private Sub txtWidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WidthTextBox.TextChanged
        WidthOptionChanged()
    End Sub

    Private Sub txtAngle_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AngleTextBox.KeyPress
        Dim textBox As TextBox = CType(eventSender, TextBox)
        eventArgs.Handled = NativeMethods.FilterNumericKey(textBox, eventArgs.KeyChar, False)
    End Sub

    Private Sub txtAngle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AngleTextBox.TextChanged
        AngleOptionChanged()
    End Sub

    Private Sub lstWidth_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WidthComboBox.SelectedIndexChanged
        WidthOptionChanged()
    End Sub

    Private Sub lstAngle_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AngleComboBox.SelectedIndexChanged
        AngleOptionChanged()
    End Sub

    ''' <summary>
    ''' Height shares the width validation routine, because WidthOptionChanged checks both inputs
    ''' together before enabling Next.
    ''' </summary>
    Private Sub lstHeight_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HeightComboBox.SelectedIndexChanged
        WidthOptionChanged()
    End Sub

    ''' <summary>
    ''' Checks width, then height; the first failing check disables Next and returns, leaving any
    ''' earlier label text unchanged.
    ''' </summary>
    Private Sub WidthOptionChanged()
        Dim iDist As Double
        Dim pFC As IFeatureClass
        Dim pLayer As IFeatureLayer

        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        pLayer = LayerLookup.GrabLayer(cmbLay.Text)
        pFC = pLayer.FeatureClass

        ' load distances
        If WidthCheckBox.Checked = True Then
            Dim bIsField As Boolean = True
            Dim sText As String = WidthComboBox.Text
            If Len(Trim(sText)) = 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            ' The combo text can be typed as well as picked, so the name is checked against the
            ' layer's fields; FindField returns -1 when no field has that name.
            If pFC.FindField(sText) = -1 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        Else
            ' IsNumeric screens out text such as "abc" before CDbl, which would otherwise throw.
            ' Zero and negative sizes are rejected.
            If IsNumeric(WidthTextBox.Text) Then
                iDist = CDbl(WidthTextBox.Text)
                If iDist <= 0 Then
                    MainWizard.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            Else
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If

        ' load distances
        If HeightCheckBox.Checked = True Then
            Dim bIsField As Boolean = True
            Dim sText As String = HeightComboBox.Text
            If Len(Trim(sText)) = 0 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            If pFC.FindField(sText) = -1 Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        Else
            ' The same rule as width applies: "3" passes, while "0", "-1" or blank text disable
            ' Next.
            If IsNumeric(HeightTextBox.Text) Then
                iDist = CDbl(HeightTextBox.Text)
                If iDist <= 0 Then
                    ' Error!!
                    MainWizard.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            Else
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If
        ' On success, the help text and normal colour are restored, clearing a red error left by a
        ' failed replacement in WizardPage_FinishClick.
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        MainWizard.CurrentPage.NextEnabled = True

    End Sub

#End Region

    ''''''''''''''''''''''''''''''''''''''''''''''
    ' Second step management
    ''''''''''''''''''''''''''''''''''''''''''''''
#Region "3rd Step Step"


    Private Sub chkHeight_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HeightCheckBox.CheckedChanged
        If HeightCheckBox.Checked Then
            HeightComboBox.Visible = True
            HeightTextBox.Visible = False
        Else
            HeightComboBox.Visible = False
            HeightTextBox.Visible = True
        End If
        WidthOptionChanged()
    End Sub

    Private Sub txtHeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles HeightTextBox.KeyPress
        Dim textBox As TextBox = CType(eventSender, TextBox)
        eventArgs.Handled = NativeMethods.FilterNumericKey(textBox, eventArgs.KeyChar, False)
    End Sub

    Private Sub txtHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HeightTextBox.TextChanged
        WidthOptionChanged()
    End Sub

    ' Changed options management, AngleOptionChanged specific
    Private Sub AngleOptionChanged()
        ' Mirrors WidthOptionChanged for the angle but drives Finish instead of Next. Zero is
        ' allowed here: "0" and "45" pass, while "-5" fails.
        Dim iDist As Double
        Dim pFC As IFeatureClass
        Dim pLayer As IFeatureLayer

        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        pLayer = LayerLookup.GrabLayer(cmbLay.Text)
        pFC = pLayer.FeatureClass

        ' load distances
        If AngleCheckBox.Checked = True Then
            Dim bIsField As Boolean = True
            Dim sText As String = AngleComboBox.Text
            If Len(Trim(sText)) = 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If pFC.FindField(sText) = -1 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            ' The empty If branch means only negative numbers fail among numeric texts.
            If IsNumeric(AngleTextBox.Text) Then
                iDist = CDbl(AngleTextBox.Text)
                If iDist >= 0 Then
                Else
                    ' Error!!
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

#End Region

    ''''''''''''''''''''''''''''''''''''''''''''''
    ' HELPER FUNCTIONS
    ''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub ActivateLayerName(ByVal sLayerName As String)

        Dim pFLayer As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim iIndex As Integer
        Dim pFld As IField = Nothing


        ' All three lists are cleared first, so switching layers never leaves field names from the
        ' previous layer.
        pFLayer = LayerLookup.GrabLayer(sLayerName)
        pFClass = pFLayer.FeatureClass
        pFields = pFClass.Fields

        ' Load fields list
        WidthComboBox.Items.Clear()
        HeightComboBox.Items.Clear()
        AngleComboBox.Items.Clear()

        For iIndex = 0 To pFields.FieldCount - 1
            pFld = pFields.Field(iIndex)

            ' Only double, integer, single and small-integer fields are offered, because each
            ' chosen field supplies a numeric width, height or angle. Text and date fields never
            ' appear.
            If pFld.Type = esriFieldType.esriFieldTypeDouble Or _
               pFld.Type = esriFieldType.esriFieldTypeInteger Or _
               pFld.Type = esriFieldType.esriFieldTypeSingle Or _
               pFld.Type = esriFieldType.esriFieldTypeSmallInteger Then
                WidthComboBox.Items.Add(pFld.Name)
                HeightComboBox.Items.Add(pFld.Name)
                AngleComboBox.Items.Add(pFld.Name)
            End If
        Next

    End Sub

End Class
End Namespace
