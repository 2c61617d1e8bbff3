' Runs a two-page wizard in which the user picks a map layer and an output destination, then a
' numeric field and a tolerance. It then runs a contour-cleaning operation that writes a new
' feature class and adds it to the focus map. Choosing a layer fills the field list and the unit
' label. ButtonFinish and ButtonFinish2 enable Next and Finish again after each relevant input
' change. DestinationOutput is set by the output-picker click and read at Finish, so Finish
' depends on that click having succeeded. On Finish the code validates fields, checks the licence
' limit against the feature count, runs the operation, shows a result form and closes the wizard.
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry


Namespace JalneVik
Public Class CleanContoursWizard
    ''' <summary>
    ''' Holds the output name, location and replace flag returned by GetDestOutput. It keeps its
    ''' default until cmdResultShape succeeds, and FinishClick reads it without checking it again.
    ''' </summary>
    Private DestinationOutput As App.AppContext.DatasetNameInfo

#Region "Form handlers"
    Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim layerNames As New Collection
        layerNames = App.LayerLookup.GetLayerNames(App.ResourceLoader.GetString(9338))
        ' A Nothing result and an empty collection get the same message. In both cases the form
        ' closes and the constructor returns before the combo box is filled.
        If layerNames Is Nothing Then
            Dim x As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If layerNames.Count = 0 Then
            Dim x As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' VB Collection items are indexed from 1, so the loop runs from 1 to Count.
        For i As Integer = 1 To layerNames.Count
            cmbLay.Items.Add(layerNames.Item(i))
        Next

        Me.FirstPage.HelpText = "More information available on: http://www.geo.tudelft.nl/mgi/research/geoinforma" & _
    "tics/research.htm"
        ' Both pages share this text, and ButtonFinish2 copies it back into the description label
        ' once the inputs are valid.
        Me.SecondPage.HelpText = Me.FirstPage.HelpText

    End Sub
    'Clicking F1 Activates Help
    Private Sub KeyHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

            Case Keys.F1
                ' F1 and the wizard Help button open the same topic, passing the window handle as
                ' a 32-bit integer.
                App.HelpNative.ShowTopic(Handle.ToInt32(), "Clean_Contours.htm")

        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowTopic(Handle.ToInt32(), "Clean_Contours.htm")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' The wizard closes only when the user answers Yes to the confirmation.
        Dim msgResult As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, App.ResourceLoader.GetString(203440))
        If msgResult = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' ButtonFinish2 runs again for the second page so that Finish matches the current
        ' tolerance and field.
        If currentPage Is Me.SecondPage Then
            ButtonFinish2()
        End If
    End Sub
#End Region

#Region "Command Handlers"
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As IApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim Form2 As App.ResultLogoForm = Nothing
        Try

            Dim sMsgTitle As String = Me.Text
            Dim sLayerNameOrig As String = Me.cmbLay.Text
            Dim sFCShapeName As String = DestinationOutput.fullName
            ' A destination marked for replacement must still exist at its location. If it does
            ' not, the error is shown in red, the output path is cleared and nothing runs.
            If DestinationOutput.classReplace = True Then
                If App.AppContext.ExistClass(DestinationOutput.locationPath, DestinationOutput.baseName, DestinationOutput.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & DestinationOutput.fullName & App.ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            'These are the user selected parameters in the Dialog
            Dim m_dbSmallRing As Double = Convert.ToDouble(Me.ToleranceTextBox.Text)
            Dim m_sField As String = Me.FieldComboBox.Items(Me.FieldComboBox.SelectedIndex).ToString
            ' Starts empty and is passed to ValidateFields, which may place a failure message in
            ' it. That message is shown on the invalid-input path and reused further down.
            Dim sOutputFeatureClassName As String = String.Empty

            'Do the analysis
            Form2 = New App.ResultLogoForm 'Form to come with results from the analysis
            Form2.Text = sMsgTitle 'Window Title

            Dim pMapFeatureLayer As IFeatureLayer
            Dim pInFeatureClass As IFeatureClass
            Dim pOutPutFeatureclass As IFeatureClass
            Dim sMessage As String
            Dim bAnswer As Boolean
            Dim bLicensed As Boolean

            pOutPutFeatureclass = Nothing
            ' The layer is looked up again by the display text of the combo box at the moment
            ' Finish is clicked.
            pMapFeatureLayer = App.LayerLookup.GetFeatureLayer(sLayerNameOrig)
            pInFeatureClass = pMapFeatureLayer.FeatureClass

            ' Check for valid input data
            If Not App.KeyTable.ValidateFields(pInFeatureClass, sOutputFeatureClassName, Nothing) Then
                'If not valid then exit
                Form2.ResultLabel.Text = sOutputFeatureClassName
                ' On invalid input the result form opens 20 pixels up and to the left of the
                ' wizard, modal and under the wizard's owner. The wizard closes after it is
                ' dismissed.
                Form2.StartPosition = FormStartPosition.Manual
                Form2.Left = Me.Left - 20
                Form2.Top = Me.Top - 20
                Form2.Owner = Me.Owner
                Dim iResInvalid As DialogResult = Form2.ShowDialog()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            sMessage = App.ResourceLoader.GetString(155480)
            bAnswer = App.DialogHelper.ShowProgress(sMessage, sMsgTitle, True)
            ' The limit comes from 100 and the input's total feature count. If the licence does
            ' not cover it, the feature-limit notice is shown, the progress display is closed, and
            ' the wizard exits without running the operation.
            If Not App.KeyTable.IsLicensed(App.KeyTable.ComputeLimit(100, pInFeatureClass.FeatureCount(Nothing))) Then
                bLicensed = App.NativeMethods.ShowFeatureLimit(sMsgTitle)
                sMessage = App.ResourceLoader.GetString(54127)
                bAnswer = App.DialogHelper.ShowProgress(sMessage, sMsgTitle, True)
                ' Calling ShowProgress with False hides the progress display. Each exit after
                ' progress was shown makes this call, including the Catch block.
                App.DialogHelper.ShowProgress(App.ResourceLoader.GetString(54036), "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' Passes the input class, the destination's full name, the chosen field and the
            ' tolerance. A Nothing result is handled as failure below.
            pOutPutFeatureclass = App.FeatureClassBuilder.CleanContours(pInFeatureClass, sFCShapeName, m_sField, m_dbSmallRing)

            'Form2 OutputForm to be showed
            If Not pOutPutFeatureclass Is Nothing Then
                'create Layers from results add to current mxDoc
                App.LayerLookup.AddFeatureLayerToMap(pOutPutFeatureclass, pMap)

                Form2.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                sMessage = App.ResourceLoader.GetString(54127)
                bAnswer = App.DialogHelper.ShowProgress(sMessage, sMsgTitle, True)
                sMessage = App.ResourceLoader.GetString(54036)
                bAnswer = App.DialogHelper.ShowProgress(sMessage, "", False)

            Else
                ' Falls back to a generic resource message when no text came back from validation.
                If sOutputFeatureClassName = String.Empty Then
                    Form2.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    Form2.ResultLabel.Text = sOutputFeatureClassName
                End If
                sMessage = App.ResourceLoader.GetString(54021)
                bAnswer = App.DialogHelper.ShowProgress(sMessage, sMsgTitle, True)
                sMessage = App.ResourceLoader.GetString(54036)
                App.DialogHelper.ShowProgress(sMessage, "", False)
            End If
            ' On success or failure the result form sits exactly over the wizard, unlike the
            ' offset position used for invalid input.
            Form2.StartPosition = FormStartPosition.Manual
            Form2.Left = Me.Left
            Form2.Top = Me.Top
            Form2.Owner = Me.Owner
            Dim iRes As DialogResult = Form2.ShowDialog()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            App.DialogHelper.ShowProgress(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
        Finally
            ' Finally also runs on the Exit Sub paths inside Try, so Form2 is disposed on every
            ' path once it has been created.
            If Form2 IsNot Nothing Then Form2.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub


    ''' <summary>
    ''' The selected layer's spatial reference supplies the plural unit name shown beside the
    ''' tolerance. Selecting a layer also reveals the output picker, rebuilds the field list and
    ''' recomputes Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pGeoDS As IGeoDataset
        Dim pSpatRef As ISpatialReference
        Dim FeatClass As IFeatureClass
        Dim FeatLayer As IFeatureLayer

        FeatLayer = App.LayerLookup.GetFeatureLayer(Me.cmbLay.Text)
        FeatClass = FeatLayer.FeatureClass
        pGeoDS = CType(FeatClass, IGeoDataset)
        pSpatRef = pGeoDS.SpatialReference
        Me.UnitsLabel.Text = App.NativeMethods.GetSpatialUnitPlural(pSpatRef)

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        Me.FillFieldList(cmbLay.Text)
        ButtonFinish()
    End Sub

    Private Sub cmdResultShape_Click(sender As Object, e As EventArgs) Handles cmdResultShape.Click


        ' An output can be chosen only after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If


        ' GetDestOutput fills DestinationOutput. When it returns False the path text is cleared,
        ' and ButtonFinish then disables Next.
        If App.AppContext.GetDestOutput(App.ResourceLoader.GetString(203880), DestinationOutput, Me) = True Then
            txtResult.Text = DestinationOutput.fullName
        Else
            txtResult.Text = String.Empty
        End If

        ButtonFinish()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is shown.
    ''' </summary>
    Private Sub ButtonFinish()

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

#End Region

#Region "Validation Handlers"

    Private Sub checkF(ByVal objSENDER As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        ' The return value of IsDecimal becomes Handled, so any keystroke it returns True for
        ' never reaches the text box.
        e.Handled = App.NativeMethods.IsDecimal(CType(objSENDER, TextBox), e.KeyChar, False)
    End Sub

    Private Sub ToleranceTextBox_TextChanged(sender As Object, e As EventArgs) Handles ToleranceTextBox.TextChanged
        ButtonFinish2()
    End Sub

    Private Sub FieldComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FieldComboBox.SelectedIndexChanged
        ButtonFinish2()
    End Sub

    ''' <summary>
    ''' Finish is enabled only for a tolerance that parses to a nonzero Double and a non-empty
    ''' field. For example "0" or "abc" keep Finish disabled, while "2.5" or "-1" pass. On success
    ''' the description label goes back to the page help text in the normal colour, which clears a
    ''' red error left by FinishClick.
    ''' </summary>
    Private Sub ButtonFinish2()

        If ToleranceTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False

            Exit Sub
        End If
        Dim dTolerance As Double
        If Not Double.TryParse(ToleranceTextBox.Text, dTolerance) OrElse dTolerance = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False

            Exit Sub
        End If

        If FieldComboBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub


#End Region

#Region "Internal Functions"


    ''' <summary>
    ''' Clears and refills the field combo with fields whose type value is below
    ''' esriFieldTypeString. In the esriFieldType enumeration those are SmallInteger, Integer,
    ''' Single and Double, so geometry, text and other non-numeric fields are left out.
    ''' </summary>
    Private Sub FillFieldList(ByVal layerName As String)
        Dim pFieldsClass As IFields
        Dim pFieldClass As IField = Nothing
        Dim pFeatureLayer As IFeatureLayer
        Dim i As Integer
        pFeatureLayer = App.LayerLookup.GetFeatureLayer(layerName)
        'Set the selected layer fields 
        pFieldsClass = pFeatureLayer.FeatureClass.Fields

        Me.FieldComboBox.Items.Clear()
        For i = 0 To pFieldsClass.FieldCount - 1
            pFieldClass = pFieldsClass.Field(i)

            'Don't show geometry fields AND numeric field types only!!!
            If pFieldClass.Type < esriFieldType.esriFieldTypeString Then
                Me.FieldComboBox.Items.Add(pFieldClass.Name)
            End If
        Next

    End Sub

#End Region

End Class
End Namespace
