' A three-page ArcMap wizard that removes small polygons from a layer in the focused map and
' merges them into their neighbours, writing the result to a new feature class. The user picks a
' layer and an output name on the first page. On the second page the candidate polygons come
' either from a saved selection set, whose query filter is kept in pQueryFilter, or from an area
' or circularity threshold whose starting value comes from layer statistics. The third page sets
' how candidates are joined to their neighbours. The event handlers call the GridStats helpers
' after each change to enable Next or Finish, and FinishClick turns the choices into keyword
' strings, runs PolygonGeneralizer.EliminateSliverPolygons, adds the result to the map and reports
' it in a ResultLogoForm.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Public Class EliminatePolygonsWizard
    ' Eliminate small Polygons
    Dim sFieldName As String
    Dim lMeasureCalc As Double
    ''' <summary>
    ''' Set by opIdentify_Click from the chosen selection set; FinishClick reads its WhereClause
    ''' only for the IDENTIFY selection type, so that option must have been clicked successfully
    ''' before Finish.
    ''' </summary>
    Dim pQueryFilter As IQueryFilter2

    ''' <summary>
    ''' Filled by AppContext.SaveDataFile in cmdResultShape_Click; FinishClick uses fullName as the
    ''' output path and classReplace to decide whether to check the location first.
    ''' </summary>
    Dim FinalFileName As AppContext.DatasetNameInfo
    Dim TempFile As AppContext.DatasetNameInfo

    Public Sub New()
        ' Lets pending window messages run before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim pLayers As New Collection
        ' The returned VB Collection is 1-based, hence the loop from 1 to Count; Nothing and an
        ' empty collection give the same message.
        pLayers = LayerLookup.GetLayerNames("Polygon")
        If pLayers Is Nothing Then
            MsgBox("No polygon layers found in the map.", MsgBoxStyle.OkOnly, "Error")
            Close()
            Exit Sub
        End If

        If pLayers.Count = 0 Then
            MsgBox("No polygon layers found in the map.", MsgBoxStyle.OkOnly, "Error")
            Close()
        Else
            For i = 1 To pLayers.Count
                cmbLay.Items.Add(pLayers(i))
            Next
            FirstPage.HelpText = "Select the polygon layer to process and set the name of the output feature class."
            SecondPage.HelpText = "Select the small polygons to eliminate and verify the threshold."
            ThirdPage.HelpText = "Select how the small polygons are joined to their neighbors."
        End If
    End Sub

    ''' <summary>
    ''' F1 and the wizard's Help button open the same help topic, passing this form's handle as the
    ''' owner window.
    ''' </summary>
    Private Sub EliminatePolygonsWizard_KeyDown(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
        Case Windows.Forms.Keys.F1
            HelpNative.ShowHelp(Me.Handle.ToInt32, "Eliminate_small_Polygons_(Polygon_+_Line_+_Point).htm")
        End Select
    End Sub
    Private Sub EliminatePolygonsWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, "Eliminate_small_Polygons_(Polygon_+_Line_+_Point).htm")
    End Sub
    ''' <summary>
    ''' Closes only on Yes; No leaves the wizard and all its choices unchanged.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim Answer As MsgBoxResult
        Answer = MsgBox("Do you want to Close the GeoWizard ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Close the GeoWizard")
        If Answer = MsgBoxResult.Yes Then Me.Close()
    End Sub
    ''' <summary>
    ''' pgNew is the page being entered; its Next or Finish state is recomputed from the current
    ''' controls, so a state left from an earlier visit does not carry over.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal pgNew As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If pgNew Is SecondPage Then
            WizardPage2GridStats()
        ElseIf pgNew Is ThirdPage Then
            WizardPage3GridStats2()
        End If
    End Sub
    ''' <summary>
    ''' Runs the whole job: reads the choices from all three pages, validates the input layer,
    ''' checks the feature count against KeyTable, calls EliminateSliverPolygons, adds any result to
    ''' the focused map and shows the outcome before closing.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication
        Dim pDoc As IMxDocument
        Dim pMap As IMap

        Dim myLayerFile As String
        Dim myResultFile As String
        Dim mySelTYpe As String
        Dim mySelMethod As String
        Dim mySeleQty As Double
        Dim FieldVal As String
        Dim OutFile As ResultLogoForm
        Dim pFeatLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureClass2 As IFeatureClass
        Dim mySQL As String
        Dim myComb As String
        Dim myForm As String
        Dim pChain As String
        Dim cmIsChainAvalaible As Boolean
        Dim pEmpty As String
        Dim bClosed As Boolean

        pApp = AppContext.MxApplication
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Try
            myForm = Me.Text
            myLayerFile = cmbLay.Text

            myResultFile = FinalFileName.fullName
            ' When the output is marked for replacement, the location is checked first; on that
            ' branch the wizard stays open with a red message and an empty output name, so a new
            ' name has to be set.
            With FinalFileName

                If .classReplace = True Then
                    If AppContext.FileExists(.locationPath, .baseName, .locationCategory) = False Then
                        MainWizard.labDescription.Text = "Output Layer " & .fullName & " already exists."
                        MainWizard.labDescription.ForeColor = Color.Red
                        txtResult.Text = ""
                        Exit Sub
                    End If
                End If
            End With

            If AttributeOption.Checked = True Then
                mySelTYpe = "IDENTIFY"
                mySeleQty = 0
            ElseIf ThicknessOption.Checked = True Then
                mySelTYpe = "SELECT_BY_AREA"
                mySeleQty = Convert.ToDouble(RatioTextBox.Text)
            ElseIf CircularityOption.Checked = True Then
                mySelTYpe = "SELECT_BY_CIRCULARITY"
                mySeleQty = Convert.ToDouble(RatioTextBox.Text)
            Else
                Exit Sub
            End If

            mySelMethod = ""

            ' Maps the third-page option to the keyword passed as FieldVal; only BY_FIELD also
            ' sets mySelMethod to a field name, the others pass it empty.
            If DeleteOption.Checked = True Then
                FieldVal = "LEAST_THICKNESS"
            ElseIf LargestOption.Checked = True Then
                FieldVal = "LAGEST"
            ElseIf LongestOption.Checked = True Then
                FieldVal = "LONGEST"

            ElseIf FieldOption.Checked = True Then
                FieldVal = "BY_FIELD"
                ' The field choice can change after the third page was entered, so the check in
                ' WizardPage3GridStats2 is repeated here.
                If FieldComboBox.SelectedIndex < 0 Then
                    Dim Answer As MsgBoxResult
                    Answer = MsgBox("You have selected to Select by Field and no option was selected. Please Select an Option.", MsgBoxStyle.OkOnly, "Error")
                    Exit Sub
                End If
                mySelMethod = FieldComboBox.Text
            ElseIf IdentifyOption.Checked = True Then
                FieldVal = "DELETE"
            Else
                Exit Sub
            End If

            mySQL = ""
            ' Only the selection-set route passes a where clause; the threshold routes pass an
            ' empty string and carry their limit in mySeleQty.
            If mySelTYpe = "IDENTIFY" Then
                mySQL = pQueryFilter.WhereClause
            End If

            myComb = String.Empty
            OutFile = New ResultLogoForm
            OutFile.Text = myForm

            pFeatureClass2 = Nothing
            ' The layer is looked up again by the display name in cmbLay, so it must still be in
            ' the map under that name.
            pFeatLayer = LayerLookup.GetFeatureClassByAlias(myLayerFile)
            pFeatureClass = pFeatLayer.FeatureClass

            ' On failure ValidateFeatureClass leaves its message in myComb; that message is shown
            ' in the result form, placed 20 pixels up and left of the wizard, and the wizard
            ' closes.
            If Not KeyTable.ValidateFeatureClass(pFeatureClass, myComb, Nothing) Then
                OutFile.ResultLabel.Text = myComb
                OutFile.StartPosition = FormStartPosition.Manual
                OutFile.Left = Me.Left - 20
                OutFile.Top = Me.Top - 20
                OutFile.Owner = Owner
                Dim troisResult As DialogResult
                troisResult = OutFile.ShowDialog()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Posts a status chain tagged with the form title before the work starts.
            pChain = "S:[155480]:[Sliver Polygons successfully eliminated.]"
            cmIsChainAvalaible = True
            DialogHelper.UpdateChain(pChain, myForm, cmIsChainAvalaible)

            ' The layer's total feature count, taken with a Nothing filter, goes to
            ' KeyTable.CheckLimit with 100. If IsAllowed rejects the result, the progress display
            ' is closed, failure and closing chains are posted, the unused result form is disposed
            ' and the wizard closes.
            If Not KeyTable.IsAllowed(KeyTable.CheckLimit(100, pFeatureClass.FeatureCount(Nothing))) Then
                bClosed = NativeMethods.CloseProgress(myForm)
                pChain = "S:[54127]:[Process could not be finished.]"
                cmIsChainAvalaible = True
                DialogHelper.UpdateChain(pChain, myForm, cmIsChainAvalaible)
                DialogHelper.UpdateChain("S:[54036]:[]", "", False)
                OutFile.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Returns the new feature class, or Nothing when the elimination did not produce one.
            pFeatureClass2 = PolygonGeneralizer.EliminateSliverPolygons(pFeatureClass, myResultFile, mySelTYpe, mySeleQty, FieldVal, mySQL, mySelMethod)
            If Not pFeatureClass2 Is Nothing Then
                LayerLookup.Add2Map(pFeatureClass2, pMap)

                OutFile.ResultLabel.Text = "Creating result file."

                pChain = "S:[54127]:[Process successfully completed.]"
                cmIsChainAvalaible = True
                DialogHelper.UpdateChain(pChain, myForm, cmIsChainAvalaible)
                pChain = "S:[54036]:[]"
                pEmpty = ""
                cmIsChainAvalaible = False
                DialogHelper.UpdateChain(pChain, pEmpty, cmIsChainAvalaible)
            Else
                ' myComb is empty at this point unless validation wrote to it, so normally the
                ' generic message is shown.
                If myComb = String.Empty Then
                    OutFile.ResultLabel.Text = "Process could not be finished. "
                Else
                    OutFile.ResultLabel.Text = myComb
                End If
                pChain = "S:[54021]:[Process could not be finished.]"
                cmIsChainAvalaible = True
                DialogHelper.UpdateChain(pChain, myForm, cmIsChainAvalaible)
                pChain = "S:[54036]:[]"
                pEmpty = ""
                cmIsChainAvalaible = False
                DialogHelper.UpdateChain(pChain, pEmpty, cmIsChainAvalaible)
            End If

            ' Unlike the validation failure above, the result form opens exactly over the wizard;
            ' it is modal, and the wizard closes only after it is dismissed.
            OutFile.StartPosition = FormStartPosition.Manual
            OutFile.Left = Me.Left
            OutFile.Top = Me.Top
            OutFile.Owner = Owner
            Dim vResult As DialogResult
            vResult = OutFile.ShowDialog()

            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Any exception, including a bad threshold number, posts the closing chain and shows
            ' its message, and the wizard stays open for another try.
            DialogHelper.UpdateChain("S:[54036]:[]", "", False)
            MsgBox("Process could not be finished. " & ex.Message, MsgBoxStyle.OkOnly, "Error")
        Finally
            ' The document and map references are shared with the host and are left for it to manage.

        End Try
    End Sub
    ''' <summary>
    ''' A new layer shows the output-name controls, rebuilds the field list for BY_FIELD and
    ''' re-evaluates Next; an output name chosen earlier is kept.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pPolCLayer As IFeatureLayer
        Dim pPolCFClass As IFeatureClass
        Dim pPolCGeoDS As IGeoDataset
        Dim ipPolCSpatialRef As ISpatialReference2

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        pPolCLayer = LayerLookup.GetFeatureClassByAlias(cmbLay.Text)
        pPolCFClass = pPolCLayer.FeatureClass
        pPolCGeoDS = pPolCFClass
        ipPolCSpatialRef = pPolCGeoDS.SpatialReference

        Call CreateOutFieldList(cmbLay.Text)


        WizardPage3GridStats()
    End Sub
    ''' <summary>
    ''' Needs an input layer first. If the save dialog does not return True, the name box is
    ''' cleared, which keeps Next disabled.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Cannot set the name of the Output File, if you don't select an input layer.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        Dim pTitle As String
        pTitle = "Set Output File Name"

        If AppContext.SaveDataFile(pTitle, FinalFileName, Me) = True Then
            txtResult.Text = FinalFileName.fullName
        Else
            txtResult.Text = String.Empty
        End If

        WizardPage3GridStats()
    End Sub
    ''' <summary>
    ''' Next on the first page needs both an input layer and a non-empty output name.
    ''' </summary>
    Private Sub WizardPage3GridStats()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub
    ''' <summary>
    ''' SelectedLabel holds the number of features currently chosen for elimination; a count of 0
    ''' keeps Next disabled on the second page.
    ''' </summary>
    Private Sub WizardPage2GridStats()
        Dim y As String
        y = String.Empty
        If Convert.ToDouble(SelectedLabel.Text) = 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub
    ''' <summary>
    ''' Finish stays disabled only when the field-based join is chosen with no field picked; every
    ''' other option enables it.
    ''' </summary>
    Private Sub WizardPage3GridStats2()
        Dim y As String
        y = String.Empty
        If FieldOption.Checked Then
            If FieldComboBox.SelectedIndex < 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    ''' <summary>
    ''' Selection-set route: the threshold controls are hidden, and the count is reset to 0 before
    ''' the dialog opens, so a cancelled or mismatched set leaves no old count behind.
    ''' </summary>
    Private Sub opIdentify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AttributeOption.Click
        StatsGroup.Visible = False
        RatioLabel.Visible = False
        RatioTextBox.Visible = False
        RatioButton.Visible = False

        Dim datFile As New Collection
        SelectedLabel.Text = "0"
        ' GetSelectionSet returns a collection with the layer name in item 1 and the query filter
        ' in item 2.
        datFile = NativeMethods.GetSelectionSet((cmbLay.Text), Me.Handle)
        Dim strLayer As String
        strLayer = datFile(1)
        pQueryFilter = datFile(2)

        If pQueryFilter Is Nothing Or strLayer = "" Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox("Selection Set was not selected or canceled.", MsgBoxStyle.OkOnly, "Error")
            SelectedLabel.Text = "0"
            Exit Sub
        End If

        ' The set is accepted only when its layer name matches the layer chosen on the first page.
        If strLayer <> cmbLay.Text Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox("Selection set is not valid for Layer " & cmbLay.Text & ".", MsgBoxStyle.OkOnly, "Error")
            SelectedLabel.Text = "0"
            Exit Sub
        End If

        Dim X As Long
        ' The count from GetFeatureCount2 is what enables Next through WizardPage2GridStats.
        X = NativeMethods.GetFeatureCount2((cmbLay.Text))
        SelectedLabel.Text = CStr(X)

        WizardPage2GridStats()
    End Sub
    ''' <summary>
    ''' Area-threshold route: the map selection and count are cleared, so Next stays disabled until
    ''' RatioButton selects features. The statistics call returns min, max and mean separated by
    ''' tabs, and the threshold starts at min times 1.2; for example, a min of 10 gives 12.00000000.
    ''' </summary>
    Private Sub opField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ThicknessOption.Click
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pActiveView As IActiveView
        Dim iArea() As String
        Dim pApp As IApplication

        StatsGroup.Visible = True
        RatioLabel.Visible = True
        RatioTextBox.Visible = True
        RatioButton.Visible = True

        pApp = AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pActiveView = pMap
        pActiveView.Refresh()

        SelectedLabel.Text = "0"
        StatsGroup.Text = "Selected Feature Area Statistics"
        pMap.ClearSelection()

        WizardPage2GridStats()

        Try

            ' The Try has no Catch, so a failure in the statistics call or in parsing its parts
            ' goes on to the caller.
            iArea = Split(ShapeStatistics.SelectLongest((cmbLay.Text), pMap), vbTab)
            MinLabel.Text = "Min: " & FormatNumber(iArea(0), 8)
            MaxLabel.Text = "Max: " & FormatNumber(iArea(1), 8)
            MeanLabel.Text = "Mean: " & FormatNumber(iArea(2), 8)

            RatioTextBox.Text = FormatNumber(CDbl(iArea(0)) * 1.2, 8)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the area route, but SelectByMinCircularity provides the min, max and mean.
    ''' </summary>
    Private Sub opCircularity_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CircularityOption.Click
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pActiveView As IActiveView
        Dim iArea() As String
        Dim pApp As IApplication

        StatsGroup.Visible = True
        RatioLabel.Visible = True
        RatioTextBox.Visible = True
        RatioButton.Visible = True

        pApp = AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pActiveView = pMap
        pActiveView.Refresh()

        SelectedLabel.Text = "0"
        StatsGroup.Text = "Selected Feature Circularity Statistics"
        pMap.ClearSelection()

        WizardPage2GridStats()
        Try
            iArea = Split(ShapeStatistics.SelectByMinCircularity((cmbLay.Text), pMap), vbTab)
            MinLabel.Text = "Min: " & FormatNumber(iArea(0), 8)
            MaxLabel.Text = "Max: " & FormatNumber(iArea(1), 8)
            MeanLabel.Text = "Mean: " & FormatNumber(iArea(2), 8)
            RatioTextBox.Text = FormatNumber(CDbl(iArea(0)) * 1.2, 8)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    ''' <summary>
    ''' Checks the threshold against the min and max shown in the labels, then selects matching
    ''' features with the statistics routine for the checked option. With min 10 and max 50, a
    ''' threshold of 60 or 5 is reset to 12, while 20 selects features and sets the count.
    ''' </summary>
    Private Sub cmdRatio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RatioButton.Click
        Dim pPolLayer As IFeatureLayer
        Dim iMax As Double
        Dim iRatio As Double
        Dim pActiveView As IActiveView
        Dim pMap As IMap
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim sSelected As String

        pPolLayer = LayerLookup.GetFeatureClassByAlias(cmbLay.Text)
        pApp = AppContext.MxApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pActiveView = pMap

        ' The values are recovered by cutting the label prefixes off the text written in
        ' opField_Click or opCircularity_Click, so those label formats must stay unchanged.
        iRatio = Split(MinLabel.Text, "Min: ", 2)(1)
        iMax = Split(MaxLabel.Text, "Max: ", 2)(1)

        If CDbl(RatioTextBox.Text) >= iMax Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox("Threshold value cannot be greater than maximum feature area value.", MsgBoxStyle.OkOnly, "Error")
            RatioTextBox.Text = iRatio * 1.2
        ElseIf CDbl(RatioTextBox.Text) < iRatio Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox("Sum of all Smallest feature not previously selected.", MsgBoxStyle.OkOnly, "Error")
            RatioTextBox.Text = iRatio * 1.2
        Else
            Try
                If ThicknessOption.Checked = True Then
                    ' Each selection routine returns the number of selected features as text,
                    ' which becomes the count that enables Next.
                    sSelected = ShapeStatistics.SelectByMaxTouch(pPolLayer, CDbl(RatioTextBox.Text))
                ElseIf CircularityOption.Checked = True Then
                    sSelected = ShapeStatistics.SelectByCircularity(pPolLayer, CDbl(RatioTextBox.Text))
                Else
                    sSelected = "0"
                End If
                SelectedLabel.Text = sSelected
                ' Redraws the map so the new selection is visible.
                pActiveView.Refresh()

                WizardPage2GridStats()
            Finally
                ' The document and map references are shared with the host and are left for it to manage.
            End Try
        End If

    End Sub
    ''' <summary>
    ''' CheckNumeric decides whether the key is rejected; setting Handled to True discards the
    ''' character.
    ''' </summary>
    Private Sub txtRatio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RatioTextBox.KeyPress
        Dim KeyChar As Char
        Dim pTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.CheckNumeric(pTextBox, KeyChar, False)
    End Sub
    ''' <summary>
    ''' Only SelectedLabel is read, so editing the threshold does not change Next until RatioButton
    ''' runs a new selection.
    ''' </summary>
    Private Sub txtRatio_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RatioTextBox.TextChanged
        WizardPage2GridStats()
    End Sub
    ''' <summary>
    ''' Lists only integer, small integer and string fields as choices for the field-based join. The
    ''' list is cleared first so fields from a previous layer do not remain, and an error partway
    ''' through is swallowed, leaving the fields added so far.
    ''' </summary>
    Private Sub CreateOutFieldList(ByVal LayerName As String)
        Dim pPolCLayer As IFeatureLayer
        Dim pPolCFClass As IFeatureClass
        Dim pFldsON As IFields
        Dim lFldON As Integer
        Dim pFldON As IField = Nothing

        pPolCLayer = LayerLookup.GetFeatureClassByAlias(LayerName)
        pPolCFClass = pPolCLayer.FeatureClass
        pFldsON = pPolCFClass.Fields

        Try
            FieldComboBox.Items.Clear()
            For lFldON = 0 To pFldsON.FieldCount - 1
                pFldON = pFldsON.Field(lFldON)
                If pFldON.Type = esriFieldType.esriFieldTypeInteger Or pFldON.Type = esriFieldType.esriFieldTypeString Or pFldON.Type = esriFieldType.esriFieldTypeSmallInteger Then
                    FieldComboBox.Items.Add(pFldON.Name)
                End If
            Next
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' This handler and the next three hide the field list; which option each one serves is set by
    ''' its Handles clause, not its name.
    ''' </summary>
    Private Sub opThickness_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LongestOption.Click
        FieldComboBox.Visible = False
    End Sub
    Private Sub opMeasure_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DeleteOption.Click
        FieldComboBox.Visible = False
    End Sub
    Private Sub opLongest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LargestOption.Click
        FieldComboBox.Visible = False
    End Sub
    Private Sub opID_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdentifyOption.Click
        FieldComboBox.Visible = False
    End Sub
    ''' <summary>
    ''' Finish is not recomputed here; it keeps the state set when the third page was entered, and
    ''' FinishClick checks the field choice again.
    ''' </summary>
    Private Sub opByField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldOption.Click
        FieldComboBox.Visible = True
    End Sub
End Class
End Namespace
