' A wizard form that collects an input layer, an output feature class and per-feature point
' settings, then calls FeatureClassFactory.CreateRandomPointsOnPolyline and adds the result to the
' focus map. The constructor fills the layer list. Picking a layer shows its spatial reference
' name and fills the numeric field list. The save button stores the output location in resFile.
' CheckCriteria gates Next on a layer and an output name being present. CheckTheCriteria gates
' Finish on a valid point count or field. The Finish handler relies on resFile having been filled
' by cmdResult_Click before it runs.
#Region "Imports"
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports App
#End Region

Namespace JalneVik
Public Class RandomPointsOnPolylineWizard

#Region "ClassLevel Member Variables"
    ''' <summary>
    ''' Filled by AppContext.SaveNewGeoDBFC in cmdResult_Click and read on Finish, where it supplies
    ''' the output name, the replace flag and the location used when replacing an existing class.
    ''' </summary>
    Private resFile As AppContext.DatasetNameInfo
#End Region
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                Call HelpNative.ShowWordHelp(Me.Handle.ToInt32, "ET_GeoWizards119_Idx.htm")
        End Select
    End Sub

    Private Sub RandomPointsWizard_HelpClick() Handles WizardControl.HelpClick

        Call HelpNative.ShowWordHelp(Me.Handle.ToInt32, "ET_GeoWizards119_Idx.htm")

    End Sub

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Lets pending window messages run before the layer lookup below.
        Application.DoEvents()

        Dim LayerIndex As Integer
        Dim LayerNames As Collection = New Collection()
        LayerNames = LayerLookup.GetLayerNames(ResourceLoader.GetString(9338))

        ' A Nothing result and an empty collection both show the same message and close the form;
        ' only the Nothing case leaves the constructor early.
        If LayerNames Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If LayerNames.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
        Else
            ' fill the layer combobox
            For LayerIndex = 1 To LayerNames.Count
                LayerComboBox.Items.Add(LayerNames(LayerIndex))
            Next LayerIndex
            ' Both pages share one help text, which CheckTheCriteria copies back into the
            ' description label once the inputs are valid.
            LayerPage.HelpText = ResourceLoader.GetString(307448)
            FieldPage.HelpText = LayerPage.HelpText
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the wizard; any other answer leaves it open.
    ''' </summary>
    Private Sub RandomPointsWizard_CancelClick() Handles WizardControl.CancelClick
        Dim Res As MsgBoxResult
        Res = MsgBox("Do you really want to close this wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
        "Close Random Points on Polyline Wizard")
        If Res <> MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaving the field page re-runs CheckTheCriteria so the Finish state matches the current
    ''' inputs.
    ''' </summary>
    Private Sub RandomPointsWizard_movenext(ByVal ePage As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
        If ePage Is Me.FieldPage Then
            Call CheckTheCriteria()

        End If
    End Sub
    Private Sub RandomPointsWizard_FinishClick() Handles WizardControl.FinishClick

        Dim NumPoints As Integer
        Dim pApp As IApplication
        Dim TheFeatureLayer As IFeatureLayer
        Dim TheFeatureClass As IFeatureClass
        Dim pMap As IMap
        Dim IMapDocument As IMxDocument

        pApp = CType(AppContext.MxApplication, IApplication)
        IMapDocument = CType(pApp.Document, IMxDocument)
        pMap = IMapDocument.FocusMap

        Dim Title As String = Me.Text

        TheFeatureLayer = LayerLookup.GetLayerByName(LayerComboBox.Text)
        TheFeatureClass = TheFeatureLayer.FeatureClass

        Dim MinDistance As Double
        Dim MaxVal As Integer
        Dim OutFeatClass As IFeatureClass
        Dim NumField As String
        Dim ResultString As String
        Dim FeatureClassName As String

        Try
            FeatureClassName = resFile.fullName

            ' If the user chose to replace an existing class and ReplaceExistingClass returns
            ' False, the error is shown in red and the output box is cleared so another name must
            ' be picked.
            If resFile.classReplace = True Then
                If Not AppContext.ReplaceExistingClass(resFile.locationPath, resFile.baseName, resFile.locationCategory) Then
                    WizardControl.labDescription.Text = "Featureclass " & resFile.fullName & " already exists. Please select another name."
                    WizardControl.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            NumField = String.Empty

            ' Field mode passes the field name with a count of 0, and count mode passes an empty
            ' field name, so the factory receives exactly one point source.
            If NumericFieldCheckBox.Checked Then
                NumField = FieldComboBox.Text
                NumPoints = 0
            Else
                ' Non-numeric text leaves NumPoints at 0, for example "abc" gives 0 and is then
                ' caught by the check below.
                If IsNumeric(PointCountTextBox.Text) = True Then
                    NumPoints = Convert.ToInt32(PointCountTextBox.Text)
                End If
                NumField = ""
            End If

            If NumField = "" And NumPoints = 0 Then
                MsgBox("Enter or select the number of points per polyline.")
                Exit Sub
            End If
            ' A blank or non-numeric maximum falls back to 500, and a blank minimum distance falls
            ' back to 0.
            If IsNumeric(MaxTextBox.Text) = True Then
                MaxVal = Convert.ToInt32(MaxTextBox.Text)
            Else
                MaxVal = 500
            End If

            If IsNumeric(MinDistanceTextBox.Text) = True Then
                MinDistance = Convert.ToDouble(MinDistanceTextBox.Text)
            Else
                MinDistance = 0
            End If

            ResultString = String.Empty

            Dim dlg As New ResultLogoForm()

            dlg.Text = Title

            'input feature class has no features
            If Not KeyTable.FCHasFeatures(TheFeatureClass, ResultString, Nothing) Then

                dlg.ResultLabel.Text = ResultString

                dlg.StartPosition = FormStartPosition.Manual
                dlg.Left = Me.Left - 20
                dlg.Top = Me.Top - 20
                dlg.Owner = Me.Owner

                Dim i As DialogResult = dlg.ShowDialog()
                dlg.Dispose()

                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Call DialogHelper.ReportStatus(ResourceLoader.GetString(155480), Title, True)

            ' The value from KeyTable.MultiplyCount(100, feature count) must pass
            ' IsWithinFeatureLimit; otherwise the data source swap is undone, the status is
            ' reported and the wizard closes without creating output.
            If Not KeyTable.IsWithinFeatureLimit(KeyTable.MultiplyCount(100, TheFeatureClass.FeatureCount(Nothing))) Then
                Call NativeMethods.UnSwapDataSource(Title)
                Call DialogHelper.ReportStatus(ResourceLoader.GetString(54127), Title, True)
                Call DialogHelper.ReportStatus(ResourceLoader.GetString(54036), "", False)

                dlg.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' ResultString is passed in so the factory can return an error text when it yields
            ' Nothing.
            OutFeatClass = FeatureClassFactory.CreateRandomPointsOnPolyline(TheFeatureClass, FeatureClassName, NumField, NumPoints, MinDistance, MaxVal, ResultString)

            If Not OutFeatClass Is Nothing Then

                Call LayerLookup.AddFClassToMap(OutFeatClass, pMap)
                dlg.ResultLabel.Text = "An output feature class has been written to this datasource:"

                Call DialogHelper.ReportStatus(ResourceLoader.GetString(54127), Title, True)
                Call DialogHelper.ReportStatus(ResourceLoader.GetString(54036), "", False)
            Else
                ' An empty ResultString after a failed run falls back to a generic message.
                If ResultString = String.Empty Then
                    dlg.ResultLabel.Text = "An unknown error has occurred."
                Else
                    dlg.ResultLabel.Text = ResultString
                End If

                Call DialogHelper.ReportStatus(ResourceLoader.GetString(54021), Title, True)
                Call DialogHelper.ReportStatus(ResourceLoader.GetString(54036), "", False)
            End If

            ' The result dialog opens at the wizard's own position, and the wizard closes after it
            ' is dismissed.
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Left = Me.Left
            dlg.Top = Me.Top
            Dim j As DialogResult = dlg.ShowDialog()
            dlg.Dispose()

            Me.Close()

        Catch ex As Exception
            ' Any exception in the run is reported through the status helper using the VB Err
            ' description, with a suffix appended to the title.
            Dim ErrInfo As ErrObject = Err()
            Dim msg As String = ErrInfo.Description
            Call DialogHelper.ReportStatus(msg, Title & ResourceLoader.GetString(307437), True)
            ErrInfo.Description = msg
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Selecting a layer shows its spatial reference name, reveals the output and minimum distance
    ''' controls, refills the numeric field list and then re-checks whether Next may be enabled.
    ''' </summary>
    Private Sub cmbLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged

        Dim theFeatureClass As IFeatureClass
        Dim theFeatureLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference2

        theFeatureLayer = LayerLookup.GetLayerByName(LayerComboBox.Text)
        theFeatureClass = theFeatureLayer.FeatureClass

        pGeoDataset = CType(theFeatureClass, IGeoDataset)
        pSpatRef = CType(pGeoDataset.SpatialReference, ISpatialReference2)

        UnitsLabel.Text = NativeMethods.GetSrefName(pSpatRef)

        cmdResultShape.Visible = True
        txtResult.Visible = True
        LayerInfoLabel.Visible = True
        Call Me.FillCombobox2(LayerComboBox.Text)
        Me.MinDistanceGroup.Visible = True
        CheckCriteria()
    End Sub

    Private Sub cmdResult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output can only be chosen once a layer is selected; cancelling the save dialog clears
        ' the output box, which then disables Next.
        If LayerComboBox.SelectedIndex < 0 Then
            MsgBox("Select a layer before you can save your resulting featureclass to disk", MsgBoxStyle.OkOnly, "Please select layer")
            Exit Sub
        End If

        Dim sDesc As String
        sDesc = "Save Point Feature Class As..."

        If AppContext.SaveNewGeoDBFC(sDesc, resFile, Me) Then
            txtResult.Text = resFile.fullName
        Else
            txtResult.Text = String.Empty
        End If
        CheckCriteria()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present.
    ''' </summary>
    Private Sub CheckCriteria()
        If LayerComboBox.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        WizardControl.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Only the input that matches the checkbox is shown, and Finish reads the checkbox to decide
    ''' which input to use.
    ''' </summary>
    Private Sub chkNumField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericFieldCheckBox.CheckedChanged
        If NumericFieldCheckBox.Checked Then
            FieldComboBox.Visible = True
            PointCountTextBox.Visible = False
        Else
            FieldComboBox.Visible = False
            PointCountTextBox.Visible = True
        End If
        CheckTheCriteria()
    End Sub

    Private Sub txtNumPoints_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PointCountTextBox.KeyPress
        Dim numStr As TextBox = CType(sender, TextBox)
        ' Setting e.Handled to True stops the typed character from reaching the box, so the result
        ' of StringIsNumericOS decides which keys are accepted.
        e.Handled = NativeMethods.StringIsNumericOS(numStr, e.KeyChar, False)
    End Sub


    Private Sub txtNumPoints_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointCountTextBox.TextChanged
        CheckTheCriteria()
    End Sub

    Private Sub lstFields_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldComboBox.TextChanged
        CheckTheCriteria()
    End Sub

    Private Sub txtMax_keypress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaxTextBox.KeyPress
        Dim numStr As TextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.StringIsNumericOS(numStr, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and either the named field exists or the
    ''' point count is a positive number. For example, "0" or "-3" disables it and "5" enables it.
    ''' </summary>
    Private Sub CheckTheCriteria()

        Dim NumPoints As Double
        Dim TheFeatureLayer As IFeatureLayer
        Dim TheFeatureClass As IFeatureClass

        If LayerComboBox.SelectedIndex < 0 Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        TheFeatureLayer = LayerLookup.GetLayerByName(LayerComboBox.Text)
        TheFeatureClass = TheFeatureLayer.FeatureClass

        If Me.NumericFieldCheckBox.Checked Then
            Dim IsNum As Boolean = True

            Dim fldtxt As String = FieldComboBox.Text
            If Len(Trim(fldtxt)) = 0 Then
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            ' FindField accepts any field of the class, not only the numeric ones listed in the
            ' combobox, so a typed name of another field also passes.
            If TheFeatureClass.FindField(fldtxt) = -1 Then
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        ElseIf IsNumeric(PointCountTextBox.Text) = True Then
            NumPoints = CDbl(PointCountTextBox.Text)
            If NumPoints <= 0 Then
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Restoring the help text and normal colour clears the red message that the Finish handler
        ' may have set.
        WizardControl.labDescription.Text = WizardControl.CurrentPage.HelpText
        WizardControl.labDescription.ForeColor = SystemColors.ControlText
        WizardControl.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Lists only Double, Integer, Single and SmallInteger fields of the named layer. Clearing the
    ''' list first keeps fields from an earlier layer from building up. The empty Catch leaves
    ''' whatever was added before an error in place.
    ''' </summary>
    Private Sub FillCombobox2(ByVal lay As String)

        Dim theFeatureLayer As IFeatureLayer
        Dim i As Integer
        Dim field As IField = Nothing

        theFeatureLayer = LayerLookup.GetLayerByName(lay)

        Dim fields As IFields
        Dim theFeatureClass As IFeatureClass = theFeatureLayer.FeatureClass

        fields = theFeatureClass.Fields
        Try
            FieldComboBox.Items.Clear()
            For i = 0 To fields.FieldCount - 1
                ' storing the current field which is handled within loop
                field = fields.Field(i)
                ' select only numeric fields
                If field.Type = esriFieldType.esriFieldTypeDouble Or _
                field.Type = esriFieldType.esriFieldTypeInteger Or _
                field.Type = esriFieldType.esriFieldTypeSingle Or _
                field.Type = esriFieldType.esriFieldTypeSmallInteger Then

                    ' add field to combobox
                    Me.FieldComboBox.Items.Add(field.Name)

                End If
            Next i

        Catch
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The minimum distance box uses the same key filter as the count and maximum boxes.
    ''' </summary>
    Private Sub txtMinDist_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MinDistanceTextBox.KeyPress
        Dim numStr As TextBox = CType(sender, TextBox)
        e.Handled = NativeMethods.StringIsNumericOS(numStr, e.KeyChar, False)
    End Sub
End Class
End Namespace
