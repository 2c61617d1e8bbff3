' Runs a two-page wizard for one locate operation. Page one takes a layer, an ID field from that
' layer and an output dataset; page two takes a second feature class, a distance and an operation
' mode. UpdateForm gates Next and Wizard_Update gates Finish, and the change handlers call them
' again. The outputClass record is filled by the dataset chooser and read at Finish, where the
' choices go by name to RouteBuilder.LocatePoints and the outcome is shown in a modal result form.
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports App


Namespace JalneVik
Public Class LocatePointsWizard

    Dim outputClass As AppContext.DatasetNameInfo
    Dim _outputRef As ISpatialReference

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim layers As New Collection
        ' A missing collection and an empty one get the same message, and the form is closed from
        ' the constructor before any layer is listed.
        layers = LayerLookup.CollectLayers(ResourceLoader.GetString(9338))
        If layers Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
        Else
            If layers.Count = 0 Then
                MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
                Me.Close()
                Exit Sub
            End If
            ' VB Collection items are 1-based, so the loop runs from 1 to Count.
            For i = 1 To layers.Count
                cmbLay.Items.Add(layers.Item(i))
            Next
            WizardPageOne.HelpText = ResourceLoader.GetString(253986)
            ' Both pages share one help text.
            WizardPageTwo.HelpText = WizardPageOne.HelpText
        End If
    End Sub

    Private Sub LocatePointsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            Case Windows.Forms.Keys.F1
                ' F1 and the wizard's Help button open the same help topic, passing the form
                ' handle as a 32-bit integer.
                HelpNative.ShowHTMLHelp(Me.Handle.ToInt32, "Locate_points_ChMa16.htm")

        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHTMLHelp(Me.Handle.ToInt32, "Locate_points_ChMa16.htm")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Answer As Microsoft.VisualBasic.MsgBoxResult
        Answer = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.GetString(203440))
        ' Any answer other than Yes leaves the wizard open with its inputs intact.
        If Answer = vbYes Then Me.Close()
    End Sub


    Private Sub MainWizard_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is enabled only from Wizard_Update, so it is re-checked when the event reports
        ' page two, in case its inputs were already filled.
        If Page Is WizardPageTwo Then Call Wizard_Update()
    End Sub

    ''' <summary>
    ''' Choosing the first layer reloads everything that depends on it: the units label, the stored
    ''' spatial reference, the second-page class list, the ID field list and the visibility of the
    ''' output controls.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim ipSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        pFeatureLayer = LayerLookup.GetLayerByName(cmbLay.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        pGeoDataset = pFeatureClass
        ipSpatialReference = pGeoDataset.SpatialReference
        Dim un As String
        un = NativeMethods.GetUnitsFromSR(ipSpatialReference)
        UnitsLabel.Text = un
        Me._outputRef = ipSpatialReference
        Dim alayers As New Collection
        cmbLay1.Items.Clear()
        ' Clearing the items and the text drops any second-page choice made for the previous
        ' layer, so Finish must be earned again.
        cmbLay1.Text = ""
        alayers = LayerLookup.CollectFCinWS(ResourceLoader.GetString(16459))
        Dim i As Integer
        For i = 1 To alayers.Count
            cmbLay1.Items.Add((alayers.Item(i)))
        Next
        ' Mode 1 rebuilds the ID field list, which also empties the ID selection, so Next is
        ' disabled until a field is picked again.
        Call Attrib_Update(cmbLay.Text, 1)
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS2.Visible = True
        cmbIdField.Visible = True
        Call UpdateForm()
    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen once a first layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim Answer As Microsoft.VisualBasic.MsgBoxResult
            Answer = MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
        Else
            If AppContext.SelectDataset(ResourceLoader.GetString(253059), Me.outputClass, Me) Then
                ' outputClass is filled by SelectDataset. Its fullName, classReplace, locationPath,
                ' baseName and locationCategory are read at Finish.
                txtResult.Text = (Me.outputClass.fullName)
            Else
                ' A cancelled choice empties the box, which UpdateForm reads as no output and so
                ' disables Next.
                txtResult.Text = String.Empty
            End If
            Call UpdateForm()
        End If
    End Sub

    ''' <summary>
    ''' Next is enabled only when all three page-one inputs are set; the first missing one disables
    ''' it and stops the checks. For example, a chosen layer and ID field with an empty output box
    ''' still leave Next disabled.
    ''' </summary>
    Private Sub UpdateForm()
        If cmbLay.SelectedIndex < 0 Then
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
    ''' Only emptiness of the distance is checked here; whether it is numeric is checked at Finish.
    ''' </summary>
    Private Sub Wizard_Update()
        If cmbLay1.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If DistanceTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub WizardFinish() Handles MainWizard.FinishClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Try
            pMxDoc = AppContext.MxApplication.Document
            pMap = pMxDoc.FocusMap

            Dim pFeatureLayer1, pFeatureLayer2 As IFeatureLayer
            Dim pFeatureClass1, pFeatureClass2 As IFeatureClass
            pFeatureLayer1 = LayerLookup.GetLayerByName(cmbLay.Text)
            pFeatureClass1 = pFeatureLayer1.FeatureClass
            pFeatureLayer2 = LayerLookup.GetLayerByName(cmbLay1.Text)
            pFeatureClass2 = pFeatureLayer2.FeatureClass

            Dim formTitle As String
            formTitle = Me.Text

            Dim lay1 As String, lay2 As String, Idfield As String, outlay As String, toll As Double
            lay1 = cmbLay.Text
            lay2 = cmbLay1.Text
            Idfield = cmbIdField.Text
            outlay = Me.outputClass.fullName
            Dim replaceOutput As Boolean
            replaceOutput = Me.outputClass.classReplace
            ' When the chooser did not allow replacing, an existing class of the same name blocks
            ' the run: a red message appears in the wizard, the output box is cleared and the
            ' wizard stays open.
            If Not replaceOutput Then ' The Output Feature Class Name is unique
                Dim outputExists As Boolean
                outputExists = AppContext.FCexists(Me.outputClass.locationPath, Me.outputClass.baseName, Me.outputClass.locationCategory)
                If outputExists Then
                    Me.MainWizard.labDescription.Text = "The outputs Feature Class name """ & Me.outputClass.fullName & """ already exist. Choose a new one."
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If

            End If
            Dim oper As String
            ' The mode string comes from the radio buttons; MEAN is used whenever neither of the
            ' first two is checked.
            If Option0RadioButton.Checked = True Then
                oper = "CONTAINED"
            ElseIf Option1RadioButton.Checked = True Then
                oper = "INTERSECT"
            Else
                oper = "MEAN"
            End If
            ' A non-numeric distance ends Finish with no message, leaving the wizard open.
            If IsNumeric(DistanceTextBox.Text) = False Then Exit Sub
            ' The text is converted implicitly to Double, so for example "25" becomes 25.0.
            toll = DistanceTextBox.Text
            Dim res As Boolean
            Dim Meter As String
            Meter = String.Empty
            ' The result form is created before the run and takes the wizard's title.
            Dim f1 As New ResultLogoForm
            f1.Text = formTitle
            DialogHelper.SetWindowPos("Locate points", formTitle, True)
            ' The operation gets layer names rather than the classes looked up above, together
            ' with the ID field, the output full name, the distance, the mode and the focus map.
            res = RouteBuilder.LocatePoints(lay1, lay2, Idfield, outlay, toll, oper, pMap)
            If res Then
                f1.ResultLabel.Text = ("The Tool has been completed successfully.")
                DialogHelper.SetWindowPos(ResourceLoader.GetString(54127), formTitle, True)
                DialogHelper.SetWindowPos(ResourceLoader.GetString(54036), "", False)
            Else
                If Meter = String.Empty Then
                    ' On failure a generic resource message is shown.
                    f1.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    f1.ResultLabel.Text = Meter
                End If
                DialogHelper.SetWindowPos(ResourceLoader.GetString(54021), formTitle, True)
                DialogHelper.SetWindowPos(ResourceLoader.GetString(54036), "", False)
            End If
            ' The result dialog opens at the wizard's top-left corner with the same owner, is
            ' shown modally and is disposed before the wizard closes.
            f1.StartPosition = FormStartPosition.Manual
            f1.Left = Me.Left
            f1.Top = Me.Top
            f1.Owner = Me.Owner
            Dim Result As DialogResult
            Result = f1.ShowDialog()
            f1.Dispose()


            Me.Close()
            Finalize()
            Exit Sub
        Catch ex As Exception
            ' The same SetWindowPos call that follows a normal run also runs on any exception; the
            ' message is then shown under the wizard's title and the wizard stays open.
            DialogHelper.SetWindowPos(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    ''' <summary>
    ''' Only Mode 1 does anything. It lists fields whose esriFieldType value is at most String
    ''' (small and long integer, single, double and string), so date, object ID, geometry, blob and
    ''' later types cannot be chosen as the ID.
    ''' </summary>
    Private Sub Attrib_Update(ByVal layerName As String, ByVal Mode As Integer)
        Dim pFeatureLayer As IFeatureLayer
        Dim pFields As IFields
        Dim vField As IField = Nothing
        pFeatureLayer = LayerLookup.GetLayerByName(layerName)
        pFields = pFeatureLayer.FeatureClass.Fields
        Dim I As Integer
        If Mode = 1 Then
            cmbIdField.Items.Clear()
            For I = 0 To pFields.FieldCount - 1
                vField = pFields.Field(I)
                If vField.Type <= ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then cmbIdField.Items.Add(vField.Name)
            Next
            Exit Sub
        End If
    End Sub

    Private Sub DistanceTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DistanceTextBox.KeyPress
        Dim c As Char = eventArgs.KeyChar
        Dim t As TextBox = CType(eventSender, TextBox)
        ' NoNumber's result becomes Handled, so a True result discards the typed character.
        eventArgs.Handled = NativeMethods.NoNumber(t, c, False)
    End Sub

    Private Sub DistanceTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DistanceTextBox.TextChanged
        ' Each edit of the distance re-checks Finish.
        Wizard_Update()
    End Sub


    Private Sub cmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        ' Each change of the second class re-checks Finish.
        Wizard_Update()
    End Sub

End Class
End Namespace
