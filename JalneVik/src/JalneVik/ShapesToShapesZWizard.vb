' This form is a wizard. It takes a feature layer from the map, one of that layer's numeric fields
' and an output feature class, and passes them to App.FeatureClassBuilder2.CreateShapeToShapeZ.
' The constructor fills the layer list. Choosing a layer reveals the other controls and refills
' the field list. The output button fills resultClass. After every change ValidW decides whether
' Finish is enabled. Finish builds the class, adds it to the focus map, logs the outcome and shows
' a result form before the wizard closes.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace JalneVik
Public Class ShapesToShapesZWizard

#Region " Declare General Variables "
    ''' <summary>
    ''' Filled by the output dialog in cmdResultShape_Click. Finish reads fullName, classReplace,
    ''' locationPath, baseName and locationCategory from it, so it must be set before Finish can
    ''' run.
    ''' </summary>
    Private resultClass As App.AppContext.DatasetNameInfo
    Private pfeShape2shape1 As App.AppContext.DatasetNameInfo
    Private psModulo As String
#End Region

#Region " Form Events"

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim lstLayerNames As New Collection
        ' A Nothing result and an empty collection are handled the same way: a message is shown
        ' and the wizard closes without filling cmbLay.
        lstLayerNames = App.LayerLookup.GetAllFeatureLayers(App.ResourceLoader.GetText(129704))
        If lstLayerNames Is Nothing Then
            Dim answer As MsgBoxResult = MsgBox(App.ResourceLoader.GetText(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetText(203980))
            Me.Close()
            Return
        End If
        If lstLayerNames.Count = 0 Then
            Dim answer As MsgBoxResult = MsgBox(App.ResourceLoader.GetText(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetText(203980))
            Me.Close()
            Return
        End If
        'Dim To List Editable Layers In The Combo cmbLay
        For i As Integer = 1 To lstLayerNames.Count
            ' A VB Collection is indexed from 1, so the loop runs from 1 to Count rather than from
            ' 0.
            cmbLay.Items.Add(lstLayerNames.Item(i))
        Next i
        'Load The Help
        Me.DetailsPage.HelpText = App.ResourceLoader.GetText(221863)
    End Sub

    ''' <summary>
    ''' Handle F1 help key
    ''' </summary>
    Private Sub frmPrincipal_KeyDown(ByVal KeyPressEvent As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens the same help topic as the wizard's Help button, and every other key is
        ' ignored.
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                App.HelpNative.ShowHelpContent(Me.Handle.ToInt32, App.ResourceLoader.GetText(221814))
            Case Else
                Return
        End Select
    End Sub

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Show the help
    ''' </summary>
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelpContent(Me.Handle.ToInt32, App.ResourceLoader.GetText(221814))
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancel asks for confirmation, and only a Yes answer closes the wizard.
        Dim answer As MsgBoxResult = MsgBox(App.ResourceLoader.GetText(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, App.ResourceLoader.GetText(203440))
        If answer = MsgBoxResult.Yes Then Me.Close()
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

    ''' <summary>
    ''' Choose the Output Feature Class
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The output class can only be chosen after an input layer is selected; otherwise a
        ' message is shown and no dialog opens.
        If cmbLay.SelectedIndex < 0 Then
            Dim answer As MsgBoxResult = MsgBox(App.ResourceLoader.GetText(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetText(148))
            Exit Sub
        End If
        Dim gcFilter As String = App.ResourceLoader.GetText(203880)
        ' The dialog fills resultClass; on cancel the text is emptied so ValidW keeps Finish
        ' disabled.
        If App.AppContext.GetNewFeatureClassDialogExtend(gcFilter, resultClass, Me) Then
            txtResult.Text = resultClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ValidW()
    End Sub

    ''' <summary>
    ''' Validate Intput Data
    ''' </summary>
    Private Sub ValidW()
        ' Missing Input Layers?
        If cmbLay.SelectedIndex < 0 Then
            ' Finish is enabled only when all three inputs are present: a layer, a non-empty
            ' output path and a field. The checks run in order and the first one missing disables
            ' Finish and exits, so the final line is reached only when all three pass.
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If cmbZ.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Choose the input Line
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' These controls are hidden until a layer is chosen and stay visible after that, even if
        ' the selection changes.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labZ.Visible = True
        Me.cmbZ.Visible = True
        Me.MatchCheck.Visible = True

        ' cmbZ is cleared and refilled for the new layer, which leaves no field selected. The
        ' ValidW call that follows therefore disables Finish until a field is picked again.
        Call FillAttribsFloatOnly(Me.cmbLay.Text)
        Call ValidW()
    End Sub

#End Region

#Region " Navigation "

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        ' The focus map is taken before the Try block, and the new class is added to this map when
        ' it is built.
        Dim pMxApp As IApplication = App.AppContext.MxApplication
        Dim pMxDoc As IMxDocument = pMxApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Try
            Dim wizardTitle As String = Me.Text
            Dim fromName As String = Me.cmbLay.Text
            Dim newName1 As String = resultClass.fullName

            ' When the output is marked as a replacement, the existing dataset must still be
            ' found. If it is not, a red message appears, the output path is cleared and Finish is
            ' disabled, so the user stays in the wizard to choose again.
            If resultClass.classReplace Then
                If App.AppContext.ExistInMemorySpatialDataset(resultClass.locationPath, _
                resultClass.baseName, resultClass.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.GetText(203465) & resultClass.fullName & App.ResourceLoader.GetText(203500)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    ValidW()
                    Exit Sub
                End If
            End If
            ' All control values are read into locals before any work begins, so the build uses
            ' the inputs as they stood when Finish was clicked.
            Dim zFieldName As String = Me.cmbZ.Text
            Dim chkMbln As Boolean = Me.MatchCheck.Checked
            Dim errorMessage As String = String.Empty
            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = wizardTitle

            Dim logText As String = App.ResourceLoader.GetText(155480)
            ' This writes the start entry of the log. Every path below writes a closing pair of
            ' entries: a success or failure entry, then a final entry with an empty title.
            App.DialogHelper.SetGeoProcLog(logText, wizardTitle, True)
            Dim resultFeatureClass As IFeatureClass = Nothing
            ' Get Layers From TOC
            Dim inputLayer As IFeatureLayer = App.LayerLookup.GetLayerFromTOC(fromName)
            ' The layer is looked up again by the combo's text, so it relies on the map still
            ' holding a layer of that name.
            Dim lineFeatureClass As IFeatureClass = inputLayer.FeatureClass
            ' The arguments are the layer's feature class, the output name, a resource text, the
            ' chosen field name and the MatchCheck flag. A Nothing result is taken as failure.
            resultFeatureClass = App.FeatureClassBuilder2.CreateShapeToShapeZ(lineFeatureClass, newName1, App.ResourceLoader.GetText(54199), zFieldName, chkMbln)
            If resultFeatureClass Is Nothing = False Then
                Call App.LayerLookup.AddDataToTOC(resultFeatureClass, pMap)
                resultForm.ResultLabel.Text = App.ResourceLoader.GetText(137087)
                ' Set Log Successful
                logText = App.ResourceLoader.GetText(54127)
                App.DialogHelper.SetGeoProcLog(logText, wizardTitle, True)
                logText = App.ResourceLoader.GetText(54036)
                App.DialogHelper.SetGeoProcLog(logText, "", False)
            Else
                If errorMessage = String.Empty Then
                    resultForm.ResultLabel.Text = App.ResourceLoader.GetText(203690)
                Else
                    resultForm.ResultLabel.Text = errorMessage
                End If
                ' Set Log Not Successful
                logText = App.ResourceLoader.GetText(54021)
                App.DialogHelper.SetGeoProcLog(logText, wizardTitle, True)
                logText = App.ResourceLoader.GetText(54036)
                App.DialogHelper.SetGeoProcLog(logText, "", False)
            End If
            ' The result form opens at the wizard's position with the same owner. It is shown
            ' modally and disposed before the wizard closes.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            Dim formResult As System.Windows.Forms.DialogResult = resultForm.ShowDialog()
            resultForm.Dispose()

            Me.Close()
            Me.Finalize()
        Catch myError As Exception
            ' Any exception writes the failure log pair and shows its message. The wizard is left
            ' open so the inputs can be changed.
            App.DialogHelper.SetGeoProcLog(App.ResourceLoader.GetText(54021), Me.Text, True)
            App.DialogHelper.SetGeoProcLog(App.ResourceLoader.GetText(54036), "", False)
            MsgBox(myError.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

#End Region

#Region " Wizard Functions "

    ''' <summary>
    ''' This fills cmbZ with the layer's numeric fields only. A field type below esriFieldTypeString
    ''' in the esriFieldType enumeration is one of the small integer, integer, single or double
    ''' types.
    ''' </summary>
    Private Sub FillAttribsFloatOnly(ByVal layerName As String)
        Dim sourceLayer As IFeatureLayer
        Dim layerField As IField = Nothing
        ' Get Layers From TOC
        sourceLayer = App.LayerLookup.GetLayerFromTOC(layerName)
        Dim layerFields As IFields = Nothing
        Dim sourceClass As IFeatureClass = sourceLayer.FeatureClass
        layerFields = sourceClass.Fields
        ' The empty Catch keeps any error from escaping while fields are read, so cmbZ may end up
        ' with only the fields added before the failure.
        Try
            cmbZ.Items.Clear()
            ' Buscar el Campo Numerico
            For m1 As Integer = 0 To layerFields.FieldCount - 1
                layerField = layerFields.Field(m1)
                If layerField.Type < esriFieldType.esriFieldTypeString Then
                    cmbZ.Items.Add(layerField.Name)
                End If
            Next
        Catch
        Finally
            ' Released even if reading the fields fails; layerField holds only the last field
            ' read.
            App.NativeMethods.ReleaseComObject(sourceLayer)
            App.NativeMethods.ReleaseComObject(sourceClass)
            App.NativeMethods.ReleaseComObject(layerFields)
            App.NativeMethods.ReleaseComObject(layerField)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' A change of field re-runs the same Finish check as the other inputs.
    ''' </summary>
    Private Sub cmbZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        Call Me.ValidW()
    End Sub
End Class
End Namespace
