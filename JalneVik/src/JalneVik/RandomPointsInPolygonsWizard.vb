' Runs a wizard form that places random points inside the polygons of a chosen map layer and
' writes them to a new feature class. The constructor fills the layer list, and picking a layer
' loads its numeric fields and unit labels and reveals the output controls. The result-shape
' button fills m_resultTarget through the save dialog. SecondPage_PageEnter gates Next and
' MainWizard_CheckError gates Finish from the current inputs. On Finish the inputs are parsed with
' defaults, the input class is validated and checked against a shape-count limit, and
' FeatureClassFactory.CreateRandomPoints builds the output, which is added to the focus map and
' reported in a ResultLogoForm.
#Region "Imports"
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework

Imports NorlaTro
Imports App
#End Region

Namespace JalneVik
Public Class RandomPointsInPolygonsWizard
#Region "Private Vars"
    ''' <summary>
    ''' Output location chosen through SaveShapeDialog in cmdResultShape_Click. Finish reads its
    ''' fullName, classReplace and location parts, so a target must have been picked first;
    ''' SecondPage_PageEnter keeps Next disabled while txtResult is empty.
    ''' </summary>
    Private m_resultTarget As App.AppContext.DatasetNameInfo
#End Region

#Region "New"
    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim pLayNames As New Collection
        ' The returned Collection replaces the empty one created above and is 1-based, which is
        ' why the fill loop below runs from 1 to Count.
        pLayNames = LayerLookup.GetLayerNames(ResourceLoader.GetString(9171))

        ' A Nothing result and an empty list get the same message and close the form, so the
        ' wizard never opens without a layer to choose.
        If pLayNames Is Nothing Then
            Dim retval As MsgBoxResult
            retval = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If pLayNames.Count = 0 Then
            Dim retval As MsgBoxResult
            retval = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        For i As Integer = 1 To pLayNames.Count
            cmbLay.Items.Add(pLayNames.Item(i))
        Next

        'Help Text
        Me.FirstPage.HelpText = ResourceLoader.GetString(306433)
        ' Both pages share one help text, and MainWizard_CheckError copies the current page's
        ' HelpText back into the description label when it clears an error.
        Me.SecondPage.HelpText = Me.FirstPage.HelpText
    End Sub
#End Region

#Region "Wizard"
#Region "Wizard Handlers"
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub RandomPointsInPolygonsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim eventKeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        If eventKeyCode = System.Windows.Forms.Keys.F1 Then 'when triggered by F1
            Call HelpNative.ShowHelp(Me.Handle.ToInt32, "ET__Random_points_in_polygons.htm")
        End If
    End Sub
#End Region

#Region "Wizard Events"
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick

        Dim retval As MsgBoxResult
        retval = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.GetString(203440))
        If retval = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpNative.ShowHelp(Me.Handle.ToInt32, "ET__Random_points_in_polygons.htm")
    End Sub

    ''' <summary>
    ''' Validation runs only when leaving SecondPage, and it sets FinishEnabled on whatever page is
    ''' current at that moment.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If page Is Me.SecondPage Then
            Me.MainWizard_CheckError()
        End If
    End Sub

    ''' <summary>
    ''' Reads the map from the host application before any checks, because a successful result is
    ''' added to the focus map as a new layer.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim ClassReplaceing As Boolean
        Dim strResult As String
        Dim pResultFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim p2Window As System.Drawing.Color
        Dim strQuery As String
        Dim pFRes As ResultLogoForm
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pInFeatureClass As IFeatureClass = Nothing
        Dim lNumFeats As Integer
        Dim appROT As IApplication
        Dim strLayer As String
        Dim lMaxPerSquare As Integer
        Dim lMinDistBetween As Double
        Dim lMinDistFromPolyBorder As Double

        'unsaved results are shown as a new layer in the TOC so we need the target map
        appROT = App.AppContext.MxApplication
        pMxDoc = appROT.Document
        pMap = pMxDoc.FocusMap
        strResult = Me.Text

        'Get the selected ArcGIS Layer
        pLayer = LayerLookup.GetLayerByName((cmbLay.Text))
        pInFeatureClass = pLayer.FeatureClass

        ' first of all, make sure that our current result location allows class replacement
        Dim sResultFullName As String
        sResultFullName = m_resultTarget.fullName
        ClassReplaceing = m_resultTarget.classReplace
        ' When the target would replace an existing class, an unwritable location is reported in
        ' red in the description label and the method returns without closing, so the user can
        ' choose another target.
        If (ClassReplaceing = True) Then
            If Not (App.AppContext.IsItValidLocationToWrite(m_resultTarget.locationPath, m_resultTarget.baseName, m_resultTarget.locationCategory)) Then
                'show error message
                Me.MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & m_resultTarget.fullName & ResourceLoader.GetString(203500)
                Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = "" ' set allow to move next page to false
                Return
            End If
        End If

        Dim sField As String = String.Empty
        ' In field mode the count is forced to 0, so the per-polygon number comes from the named
        ' attribute instead of the text box.
        If Me.NumFieldCheckBox.Checked = True Then
            sField = (Me.FieldComboBox.Text)
            lNumFeats = 0
        Else
            ' Non-numeric text leaves lNumFeats at its default of 0, which the next check then
            ' rejects.
            If IsNumeric(Me.PointCountTextBox.Text) Then
                lNumFeats = Convert.ToInt32(Me.PointCountTextBox.Text)
            End If
            sField = ""
        End If

        ' Rejects the run when there is neither a field name nor a count, for example when the
        ' count box holds "abc". The form stays open.
        If sField = "" And lNumFeats = 0 Then 'At least one number source required!
            Dim retval As MsgBoxResult
            retval = MsgBox(ResourceLoader.GetString(61628))
            Return
        End If

        ' Blank or non-numeric optional boxes fall back to defaults: an empty Max box gives 500
        ' per square, and empty distance boxes give 0.
        If (IsNumeric(Me.MaxTextBox.Text) = True) Then
            lMaxPerSquare = Convert.ToInt32(Me.MaxTextBox.Text)
        Else
            lMaxPerSquare = 500
        End If

        If (IsNumeric(Me.MinDistTextBox.Text) = True) Then
            lMinDistFromPolyBorder = Convert.ToDouble(Me.MinDistTextBox.Text)
        Else
            lMinDistFromPolyBorder = 0
        End If

        If (IsNumeric(Me.MinDistBetweenTextBox.Text) = True) Then
            lMinDistBetween = Convert.ToDouble(Me.MinDistBetweenTextBox.Text)
        Else
            lMinDistBetween = 0
        End If

        ' strQuery starts empty. After ValidateFeatureClass and CreateRandomPoints run, its text
        ' is what the result form shows as the message.
        strQuery = String.Empty

        ' add the result to its location
        pFRes = New ResultLogoForm
        pFRes.Text = strResult

        ' A class that fails validation shows the message in a result form placed 20 pixels above
        ' and left of the wizard, then closes the wizard without creating any output.
        If Not KeyTable.ValidateFeatureClass(pInFeatureClass, strQuery, Nothing) Then
            pFRes.ResultLabel.Text = strQuery
            pFRes.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            pFRes.Left = Me.Left - 20
            pFRes.Top = Me.Top - 20
            pFRes.Owner = Me.Owner
            Dim retButt As System.Windows.Forms.DialogResult
            retButt = pFRes.ShowDialog()
            pFRes.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        strLayer = "Random Points in Polygons"
        Call DialogHelper.SetValue(strLayer, strResult, True)
        ' The input class's feature count goes through CheckShapeCount and IsWithinLimit. When the
        ' limit is exceeded, WaitModal is shown with the form title, the values are recorded, and
        ' the wizard closes with no output created.
        If Not KeyTable.IsWithinLimit(KeyTable.CheckShapeCount(100, pInFeatureClass.FeatureCount(Nothing))) Then
            ClassReplaceing = NativeMethods.WaitModal(strResult)
            strLayer = "AbortedDisaruptiveNumShapes"
            Call DialogHelper.SetValue(strLayer, strResult, True)
            Call DialogHelper.SetValue(ResourceLoader.GetString(54036), "", False)
            pFRes.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        End If

        ' A Nothing return means creation failed. Any message produced by the call is then read
        ' from strQuery below.
        pResultFeatureClass = FeatureClassFactory.CreateRandomPoints(pInFeatureClass, sResultFullName, sField, lNumFeats, lMinDistBetween, lMinDistFromPolyBorder, lMaxPerSquare, strQuery)

        ' On success the new class is added to the map captured at the start of this method, and
        ' the success message replaces the label text.
        If Not (pResultFeatureClass Is Nothing) Then
            Call LayerLookup.AddFeatureClassToMap(pResultFeatureClass, pMap)
            pFRes.ResultLabel.Text = ResourceLoader.GetString(137087)
            strLayer = "AbortedDisaruptiveNumShapes"
            Call DialogHelper.SetValue(strLayer, strResult, True)

            strLayer = ResourceLoader.GetString(54036)
            Call DialogHelper.SetValue(strLayer, "", False)
        Else
            ' On failure the specific text in strQuery is shown when present, and a generic
            ' resource message is used otherwise.
            If strQuery = String.Empty Then
                pFRes.ResultLabel.Text = ResourceLoader.GetString(203690)
            Else
                pFRes.ResultLabel.Text = strQuery
            End If
            strLayer = ResourceLoader.GetString(54021)
            Call DialogHelper.SetValue(strLayer, strResult, True)

            strLayer = ResourceLoader.GetString(54036)
            Call DialogHelper.SetValue(strLayer, "", False)
        End If

        ' On both success and failure the result form opens modally at the wizard's exact
        ' position, and the wizard closes after it is dismissed.
        pFRes.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        pFRes.Left = Me.Left
        pFRes.Top = Me.Top
        pFRes.Owner = Me.Owner
        pFRes.ShowDialog()
        pFRes.Dispose()
        Me.Close()

        ' The document and map references are shared with the host and are left for it to manage.
    End Sub
#End Region

#End Region

#Region "Control Events"
    ''' <summary>
    ''' Runs on every layer choice, so the unit labels, field list and control visibility always
    ''' match the current layer.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference2


        'Set the unit labels to the MapUnits of the selected Layer
        pFeatLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        pFeatClass = pFeatLayer.FeatureClass

        ' The feature class is read through its IGeoDataset interface to get the spatial
        ' reference. Its horizontal units label both distance inputs, so distances are entered in
        ' that layer's map units.
        pGeoDataset = pFeatClass
        pSpatialRef = pGeoDataset.SpatialReference

        Me.UnitsLabel.Text = NativeMethods.GetHorizMapUnits(pSpatialRef)
        Me.BetweenUnitsLabel.Text = NativeMethods.GetHorizMapUnits(pSpatialRef)

        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.SetupNumberOfPointsList(Me.cmbLay.Text)
        Me.MinDistGroup.Visible = True
        Me.MinDistBetweenGroup.Visible = True
        ' The Next state is re-evaluated because a layer is now selected.
        SecondPage_PageEnter()
    End Sub

    ''' <summary>
    ''' A layer must be selected before an output can be chosen. Without one the user gets a message
    ''' and the save dialog is not opened.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim strLayer As String
        Dim vResult As Boolean

        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If

        strLayer = ResourceLoader.GetString(203880)
        ' SaveShapeDialog fills m_resultTarget. A cancelled dialog clears txtResult, which
        ' disables Next on the re-check below.
        vResult = App.AppContext.SaveShapeDialog(strLayer, m_resultTarget, Me)

        If vResult Then
            Me.txtResult.Text = m_resultTarget.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        SecondPage_PageEnter()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the result text is non-empty. In VB string
    ''' comparison vbNullString equals "", so a blank box counts as empty.
    ''' </summary>
    Private Sub SecondPage_PageEnter()


        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf Me.txtResult.Text = vbNullString Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only one number source is shown at a time: the field combo in field mode, the count box
    ''' otherwise. Finish is then re-validated for the new mode.
    ''' </summary>
    Private Sub NumFieldCheckBox_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumFieldCheckBox.CheckedChanged
        If NumFieldCheckBox.Checked = True Then
            Me.FieldComboBox.Visible = True
            Me.PointCountTextBox.Visible = False
        Else
            Me.FieldComboBox.Visible = False
            Me.PointCountTextBox.Visible = True
        End If

        Me.MainWizard_CheckError()
    End Sub

    ''' <summary>
    ''' A True result from NumericKeyPress sets Handled, and WinForms then drops the typed character
    ''' from the box.
    ''' </summary>
    Private Sub PointCountTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PointCountTextBox.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        Dim Button As System.Windows.Forms.TextBox = eventSender
        eventArgs.Handled = NativeMethods.NumericKeyPress(Button, KeyAscii, False)
    End Sub

    Private Sub PointCountTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PointCountTextBox.TextChanged
        Me.MainWizard_CheckError()
    End Sub

    Private Sub FieldComboBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldComboBox.TextChanged
        Me.MainWizard_CheckError()
    End Sub

    ''' <summary>
    ''' The Max box uses the same key filtering as the point count box.
    ''' </summary>
    Private Sub MaxTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MaxTextBox.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        Dim Button As System.Windows.Forms.TextBox = eventSender
        eventArgs.Handled = NativeMethods.NumericKeyPress(Button, KeyAscii, False)
    End Sub
#End Region

#Region "Wizard Methods"
    ''' <summary>
    ''' Finish is enabled only when a layer is chosen and the active number source is valid. In
    ''' field mode the name must be non-blank and FindField must not return -1. In count mode the
    ''' text must be numeric and positive, so "12" passes while "0" or "-3" fails. Each failure path
    ''' only disables Finish and leaves the description label unchanged.
    ''' </summary>
    Private Sub MainWizard_CheckError()
        Dim lNum As Double
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bFieldNum As Boolean
        Dim sFieldName As String
        'Disallow finishing if no item was selected from the combobox 
        'or no valid number of points was specified.
        If Me.cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        pFeatLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        pFeatClass = pFeatLayer.FeatureClass

        'Validate that we have an appropriate Number
        If Me.NumFieldCheckBox.Checked = True Then
            bFieldNum = True
            sFieldName = Me.FieldComboBox.Text
            'Check for empty field name
            If Len(Trim(sFieldName)) = 0 Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            'Check if field exists in layer
            If pFeatClass.FindField(sFieldName) = -1 Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            If IsNumeric(Me.PointCountTextBox.Text) = True Then
                lNum = CDbl(Me.PointCountTextBox.Text)
                If lNum > 0 Then
                    'ok
                Else
                    'not a positive number
                    Me.MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                'no numeric text
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        ' Reaching this point means the input is valid, so the description reverts to the page
        ' help text in the normal color, clearing any red error left by Finish.
        Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
        Me.MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Lists only integer, small-integer, single and double fields, the types usable as a point
    ''' count. The combo is cleared first so fields from a previously selected layer do not remain.
    ''' </summary>
    Private Sub SetupNumberOfPointsList(ByVal sLayer As String)

        Dim pFeatLayer As IFeatureLayer
        Dim pFields As IFields
        Dim i As Integer
        Dim pField As IField = Nothing

        pFeatLayer = LayerLookup.GetLayerByName(sLayer)
        pFields = pFeatLayer.FeatureClass.Fields
        ' Any exception inside the loop is swallowed, leaving the combo with whichever names were
        ' added before it.
        Try
            'iterate thru fields
            Me.FieldComboBox.Items.Clear()
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)

                If ((pField.Type = esriFieldType.esriFieldTypeInteger) Or pField.Type = esriFieldType.esriFieldTypeSmallInteger) Or pField.Type = esriFieldType.esriFieldTypeSingle Or pField.Type = esriFieldType.esriFieldTypeDouble Then
                    Dim idx As Integer = Me.FieldComboBox.Items.Add(pField.Name)
                End If
            Next
        Catch
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The border-distance box uses the same key filtering as the other numeric inputs.
    ''' </summary>
    Private Sub MinDistTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MinDistTextBox.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        Dim Button As System.Windows.Forms.TextBox = eventSender
        eventArgs.Handled = NativeMethods.NumericKeyPress(Button, KeyAscii, False)
    End Sub

#End Region

End Class
End Namespace
