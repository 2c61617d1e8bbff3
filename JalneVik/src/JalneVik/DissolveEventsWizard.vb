' Runs a wizard that dissolves the line features of a chosen map layer into a new feature class,
' grouped by an id field. The constructor fills the layer list and sets titles and help text for
' one of two wizard functions. Choosing a layer loads its id-field candidates, and choosing an
' output target fills the result box; Check and Wizard_Page3 gate the Next and Finish buttons from
' those choices. FinishClick reads the shared selections, calls RouteBuilder.Dissolve_Lines, logs
' the outcome and shows a result form before closing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Geoprocessor
Imports NorlaTro
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports ETGWCommonApp
Imports App

Namespace JalneVik
Public Class DissolveEventsWizard
    ''' <summary>
    ''' Output target filled by AppContext.setOutFCParams in cmdResultShape_Click; FinishClick later
    ''' reads its fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Dim DefValResultFeatureClass As AppContext.DatasetNameInfo
    Dim _DefaultSpatialReference As ISpatialReference
    ''' <summary>
    ''' Function key passed in by the caller; it picks the title and help text here and the
    ''' multi-part flag in FinishClick.
    ''' </summary>
    Dim wizardFunction As String

    Sub New(ByVal sFun As String)
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        wizardFunction = sFun

        Dim names As Collection = New Collection
        ' A Nothing result and an empty collection both lead to the same message and close the
        ' wizard.
        names = LayerLookup.getMaplayers(ResourceLoader.GetString(9338))

        If names Is Nothing Then
            Dim answer As MsgBoxResult = _
                MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
        Else
            If names.Count = 0 Then
                Dim answer As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, _
                                                   ResourceLoader.GetString(203980))
                Me.Close()
                Exit Sub
            End If

            ' The VB Collection is 1-based, so indexing runs from 1 to Count.
            For i As Integer = 1 To names.Count
                LayerComboBox.Items.Add(names(i))
            Next

            ' If sFun matches neither resource string, the default form title and help text stay
            ' in place, but FieldPage still copies ResultPage's help text below.
            If wizardFunction = ResourceLoader.GetString(142328) Then
                Me.Text = ResourceLoader.GetString(253096)
                MainWizard.HelpTitle = ResourceLoader.GetString(253141)
                ResultPage.HelpText = ResourceLoader.GetString(253172)
            ElseIf wizardFunction = ResourceLoader.GetString(142394) Then
                Me.Text = ResourceLoader.GetString(253350)
                MainWizard.HelpTitle = ResourceLoader.GetString(253401)
                ResultPage.HelpText = ResourceLoader.GetString(253438)
            End If
            FieldPage.HelpText = ResultPage.HelpText
        End If
    End Sub

    Private Sub DissolveEventsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' F1 opens the same help topic as the wizard's Help button.
            Dim windowHandle As Integer = Me.Handle.ToInt32
            Dim str As String = ResourceLoader.GetString(252986)
            HelpNative.ShowHtmlHelp(windowHandle, str)
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim windowHandle As Integer = Me.Handle.ToInt32
        Dim str As String = ResourceLoader.GetString(252986)
        HelpNative.ShowHtmlHelp(windowHandle, str)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancelling needs a Yes in the confirmation box; No leaves the wizard open with its state
        ' intact.
        Dim answer As MsgBoxResult = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
        If answer = MsgBoxResult.Yes Then Me.Close()
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Field-page buttons are re-evaluated each time the wizard moves onto that page.
        If NextPage Is FieldPage Then
            Wizard_Page3()
        End If
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim myApp As IApplication = AppContext.MxApplication
        Dim myFocusMap As IMap
        Dim myDoc As IMxDocument = myApp.Document
        myFocusMap = myDoc.FocusMap

        Try
            Dim pFeatureLayerstr As String = LayerComboBox.Text
            Dim strpage3title As String = Me.Text
            Dim _IdField As String = cmbIdField.Text
            Dim DissolveFieldOutpathstr As String = DefValResultFeatureClass.fullName

            Dim ReplaceExistingFC As Boolean = DefValResultFeatureClass.classReplace
            ' When replacing is requested, the named class must already exist at its location;
            ' otherwise the error is shown in red in the wizard, the result box is cleared and
            ' nothing is dissolved.
            If ReplaceExistingFC = True Then
                If AppContext.Exist_Class(DefValResultFeatureClass.locationPath, DefValResultFeatureClass.baseName, _
                               DefValResultFeatureClass.locationCategory) = False Then
                    MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & DefValResultFeatureClass.fullName & ResourceLoader.GetString( _
                        203500)

                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim sMulti As Boolean
            ' Multi-part output is requested only for the first wizard function; every other value
            ' of wizardFunction passes False.
            If wizardFunction = ResourceLoader.GetString(142328) Then
                sMulti = True
            Else
                sMulti = False
            End If

            Dim sStyle As String
            ' Style comes from the option buttons: the first two each map to their own resource
            ' string, and any other state falls back to the third.
            If FirstOption.Checked = True Then
                sStyle = ResourceLoader.GetString(89639)
            ElseIf SecondOption.Checked = True Then
                sStyle = ResourceLoader.GetString(53518)
            Else
                sStyle = ResourceLoader.GetString(130108)
            End If

            Dim WizardShape As String = String.Empty

            Dim resultForm As New ResultLogoForm

            resultForm.Text = strpage3title
            Dim dissolveDone As Boolean
            ' A start entry is logged first; after the dissolve, either a success or a failure
            ' entry follows, and then a closing entry with an empty title.
            DialogHelper.CommitLog(ResourceLoader.GetString(155480), strpage3title, True)
            ' Layer name, output path and id field are passed as the texts currently shown in the
            ' controls, along with the focus map of the host document.
            dissolveDone = RouteBuilder.Dissolve_Lines(pFeatureLayerstr, DissolveFieldOutpathstr, _IdField, sMulti, sStyle, myFocusMap)

            If dissolveDone = True Then
                resultForm.ResultLabel.Text = ResourceLoader.GetString(137087)
                DialogHelper.CommitLog(ResourceLoader.GetString(54127), strpage3title, True)
                DialogHelper.CommitLog(ResourceLoader.GetString(54036), "", False)
            Else
                If WizardShape = String.Empty Then
                    resultForm.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = WizardShape
                End If
                DialogHelper.CommitLog(ResourceLoader.GetString(54021), strpage3title, True)
                DialogHelper.CommitLog(ResourceLoader.GetString(54036), "", False)
            End If

            ' Result form opens at the wizard's top-left corner under the wizard's owner and is
            ' modal, so the wizard closes only after it is dismissed.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Owner
            resultForm.ShowDialog()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' On any exception the wizard shows an error and logs failure and closing entries, but
            ' stays open so the user can retry.
            MsgBox(ResourceLoader.GetString(203690), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            DialogHelper.CommitLog(ResourceLoader.GetString(54021), Me.Text, True)
            DialogHelper.CommitLog(ResourceLoader.GetString(54036), "", False)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Dim featureLayer As IFeatureLayer

        ' Layer lookup is by the displayed name, so two layers sharing a name resolve to whichever
        ' one LayerLookup returns.
        featureLayer = LayerLookup.GetFeatureLayerByName(LayerComboBox.Text)
        Dim sourceFeatureClass As IFeatureClass = featureLayer.FeatureClass
        Dim sourceFeatureDataset As IGeoDataset = sourceFeatureClass
        ' Spatial reference of the chosen layer's feature class is kept on the form each time the
        ' layer changes.
        _DefaultSpatialReference = sourceFeatureDataset.SpatialReference

        genrelayerdetails(LayerComboBox.Text, 1)

        ' Output and id-field controls appear only after a layer is chosen.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        Status1Label.Visible = True
        Status2Label.Visible = True
        cmbIdField.Visible = True
        Check()
    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output target can only be picked once a layer is selected; otherwise a message
        ' appears and nothing changes.
        If LayerComboBox.SelectedIndex < 0 Then
            Dim answer As MsgBoxResult = MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If

        Dim locationCategory As String = ResourceLoader.GetString(253059)

        ' On failure the result box is cleared, so Check disables Next until a new target is
        ' chosen.
        If AppContext.setOutFCParams(locationCategory, DefValResultFeatureClass, Me) = True Then
            txtResult.Text = DefValResultFeatureClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Check()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the result box holds a non-empty output
    ''' name.
    ''' </summary>
    Private Sub Check()
        If LayerComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' With no id field both Next and Finish are disabled.
    ''' </summary>
    Private Sub Wizard_Page3()
        If cmbIdField.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            FieldPage.FinishEnabled = False
        Else
            ' Only Finish is set here; Next keeps whatever state it already had.
            MainWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub genrelayerdetails(ByVal PagesourceFeatureLayerstr As String, ByVal restype As Integer)
        Dim fld As IField
        Dim fieldc As Integer, findx As Integer
        fld = Nothing

        Dim featureLayer As IFeatureLayer
        featureLayer = LayerLookup.GetFeatureLayerByName(PagesourceFeatureLayerstr)

        Dim fs As IFields
        fs = featureLayer.FeatureClass.Fields

        ' Only restype 1 refreshes the id-field list; any other value leaves cmbIdField unchanged.
        If restype = 1 Then
            cmbIdField.Items.Clear()

            fieldc = fs.FieldCount - 1
            For findx = 0 To fieldc
                fld = fs.Field(findx)
                ' In the esriFieldType enum, small integer, integer, single, double and string
                ' come before string's position, so this keeps numeric and text fields and skips
                ' dates, geometry, OID, blobs and later types.
                If fld.Type <= esriFieldType.esriFieldTypeString Then
                    cmbIdField.Items.Add(fld.Name)
                End If
            Next
        End If

    End Sub

    Private Sub cmbIdField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        cmbIdField.SelectedIndexChanged
        ' Each id-field change re-checks the field page, so Finish follows the current selection.
        Wizard_Page3()
    End Sub
End Class
End Namespace
