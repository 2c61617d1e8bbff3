' A wizard form that collects a polygon layer, an id field from that layer, an output class, a
' second layer and a method choice, then runs the locate-polygons routine and reports the outcome
' in a modal result form. The constructor fills the first combo and closes the form if the lookup
' finds no layers. Choosing the first layer records its spatial reference, refills the second
' combo and lists its id fields, and the validate methods then enable Next or Finish on the
' current page. FinishClick reads the controls, checks the replace target and writes task entries
' before and after the run.
Imports System.XML
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools

Namespace JalneVik
Public Class LocatePolygonsWizard


    ''' <summary>
    ''' Set to the spatial reference of the first layer's feature class each time that combo's
    ''' selection changes.
    ''' </summary>
    Dim gSR As ISpatialReference
    ''' <summary>
    ''' Filled through the output chooser in cmdResult_Click; FinishClick reads its full name,
    ''' replace flag and location from it.
    ''' </summary>
    Dim OutputShape As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' A Nothing or empty collection from the lookup shows the same message and closes the form
    ''' before the help text is assigned.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim col As New Collection
        col = App.LayerLookup.InitLayerCombos(App.ResourceLoader.GetString(9338))
        If col Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If col.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' Collection indexing starts at 1, so the loop runs from 1 to Count.
        For i = 1 To col.Count
            Dim z As Integer = FirstLayerComboBox.Items.Add(col(i))
        Next i
        SelectLayerPage.HelpText = App.ResourceLoader.GetString(254655)
        OptionsPage.HelpText = SelectLayerPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 and the wizard's help button open the same help page, passing the window handle as an
    ''' Int32.
    ''' </summary>
    Private Sub F1_pressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            App.HelpNative.ShowHTMLPage(Me.Handle.ToInt32(), App.ResourceLoader.GetString(254604))
        End If
    End Sub

    Private Sub ShowHelp() Handles PageWizard.HelpClick
        App.HelpNative.ShowHTMLPage(Me.Handle.ToInt32(), App.ResourceLoader.GetString(254604))
    End Sub
    
    Private Sub cancel_click() Handles PageWizard.CancelClick
        Dim res As MsgBoxResult
        ' The form closes only when the user answers Yes; No leaves the wizard as it was.
        res = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, App.ResourceLoader.GetString(203440))
        If res = MsgBoxResult.Yes Then Me.Close()
    End Sub

    ''' <summary>
    ''' Finish is re-evaluated only when the event reports OptionsPage as its sender.
    ''' </summary>
    Private Sub WizardPage_MoveNext(ByVal sender As NorlaTro.WizardPage) Handles PageWizard.OnMoveNext
        If sender Is OptionsPage Then
            validate_wizard5_finish()
        End If
    End Sub


    Private Sub FinishClick() Handles PageWizard.FinishClick
        Dim mxApp As IApplication = App.AppContext.MxApplication
        Dim Map As IMap
        Dim document As IMxDocument = mxApp.Document
        Map = document.FocusMap
        Dim pfl As IFeatureLayer
        Dim ipc1, ipc2 As IFeatureClass
        Dim errorMessage As String
        Dim Classname, layer1Name As String
        Dim ShowTitle, Methodo, ids, Opt, formTitle As String

        Dim res11 As Boolean

      
        Try
 

            ' If the lookup returns Nothing for either name, reading FeatureClass throws and the
            ' Catch block shows the exception message.
            pfl = App.LayerLookup.getFeatureLayer_reload(FirstLayerComboBox.Text)
            ipc1 = pfl.FeatureClass
            pfl = App.LayerLookup.getFeatureLayer_reload(SecondLayerComboBox.Text)
            ipc2 = pfl.FeatureClass


            formTitle = Me.Text
            layer1Name = FirstLayerComboBox.Text
            Opt = SecondLayerComboBox.Text
            ids = cmbIdField.Text
            Classname = OutputShape.fullName
            ' When replacement is requested but ClassExists reports false, the description turns
            ' red, the output name is cleared and nothing runs.
            If OutputShape.classReplace = True Then
                If App.AppContext.ClassExists(OutputShape.locationPath, OutputShape.baseName, OutputShape.locationCategory) = False Then
                    PageWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & OutputShape.fullName & App.ResourceLoader.GetString(203500)
                    PageWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' The third string is the fallback whenever neither the first nor the second radio
            ' button is checked.
            If Me.FirstOptionRadio.Checked = True Then
                Methodo = App.ResourceLoader.GetString(89639)
            ElseIf Me.SecondOptionRadio.Checked = True Then
                Methodo = App.ResourceLoader.GetString(53518)
            Else
                Methodo = App.ResourceLoader.GetString(130108)
            End If
            errorMessage = String.Empty

            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = formTitle
            ShowTitle = App.ResourceLoader.GetString(155480)
            ' A task entry is written before the run; afterwards one success or failure entry
            ' follows, then a closing entry with empty text and False.
            res11 = App.DialogHelper.writeAppxmlDoctask(ShowTitle, formTitle, True)

            ' errorMessage goes in empty and holds any failure text once the call returns; the
            ' Boolean result chooses the branch below.
            res11 = App.RouteBuilder.FindObjectLocatePolygons(Opt, layer1Name, ids, Classname, Methodo, Map, errorMessage)

            If res11 = True Then
                resultForm.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                res11 = App.DialogHelper.writeAppxmlDoctask(App.ResourceLoader.GetString(54127), formTitle, True)
                res11 = App.DialogHelper.writeAppxmlDoctask(App.ResourceLoader.GetString(54036), "", False)
            Else
                ' A non-empty errorMessage after the call is shown as the failure text.
                If errorMessage = String.Empty Then
                    resultForm.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = errorMessage
                End If
                ShowTitle = App.ResourceLoader.GetString(54021)
                res11 = App.DialogHelper.writeAppxmlDoctask(ShowTitle, formTitle, True)
                res11 = App.DialogHelper.writeAppxmlDoctask(App.ResourceLoader.GetString(54036), "", False)
            End If

            ' The result form opens at the wizard's top-left corner with the same owner and is
            ' shown modally. After it is disposed, the wizard closes.
            resultForm.StartPosition = FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            resultForm.ShowDialog()
            resultForm.Dispose()

            Me.Close()
            Me.Finalize()


        Catch ex As Exception
            ' The closing task entry is also written here, so an exception still ends the entries
            ' opened before the run.
            App.DialogHelper.writeAppxmlDoctask(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)


        Finally

            ' The document and map references are shared with the host and are left for it to manage.
        End Try


    End Sub

    ''' <summary>
    ''' Picking a new polygon layer resets everything that depends on it, so the user cannot keep
    ''' choices made for an earlier layer.
    ''' </summary>
    Private Sub OnPolygon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstLayerComboBox.SelectedIndexChanged

        Dim pfl As IFeatureLayer
        Dim ipc1 As IFeatureClass
        Dim Ds As IGeoDataset
        Dim SR As ISpatialReference
        pfl = App.LayerLookup.getFeatureLayer_reload(FirstLayerComboBox.Text)
        ipc1 = pfl.FeatureClass
        Ds = ipc1
        SR = Ds.SpatialReference
        gSR = SR
        Dim col As New Collection
        ' The combo is cleared before it is refilled, so items from an earlier selection do not
        ' pile up.
        SecondLayerComboBox.Items.Clear()
        SecondLayerComboBox.Text = String.Empty
        col = App.LayerLookup.InitCombos(App.ResourceLoader.GetString(9171))

        For i As Integer = 1 To col.Count
            Dim z As Integer = SecondLayerComboBox.Items.Add(col(i))
        Next i
        ' Rebuilding the id field list leaves it with no selection, so the following validation
        ' keeps Next disabled until a field is picked again.
        activatePage1(FirstLayerComboBox.Text, 1)
        cmdResultShape.Visible = True
        txtResult.Visible = True
        StepOneLabel.Visible = True
        StepTwoLabel.Visible = True
        cmbIdField.Visible = True
        validate_wizard3_finish()

    End Sub

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click
        ' An output class can be chosen only after a first layer is selected. A cancelled or
        ' failed choice leaves the result text empty.
        If FirstLayerComboBox.SelectedIndex < 0 Then MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148)) : Exit Sub
        If App.AppContext.getOutputShape(App.ResourceLoader.GetString(253059), OutputShape, Me) = True Then
            txtResult.Text = OutputShape.fullName
        Else
            txtResult.Text = String.Empty
        End If
        validate_wizard3_finish()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a first layer, an id field and a non-empty output name are all
    ''' present. Each check stops at the first one that fails.
    ''' </summary>
    Private Sub validate_wizard3_finish()

        If Me.FirstLayerComboBox.SelectedIndex < 0 Then PageWizard.CurrentPage.NextEnabled = False : Exit Sub
        If Me.cmbIdField.SelectedIndex < 0 Then PageWizard.CurrentPage.NextEnabled = False : Exit Sub
        If txtResult.Text = String.Empty Then PageWizard.CurrentPage.NextEnabled = False : Exit Sub
        PageWizard.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' Finish depends only on a second layer being selected.
    ''' </summary>
    Private Sub validate_wizard5_finish()

        If Me.SecondLayerComboBox.SelectedIndex < 0 Then PageWizard.CurrentPage.FinishEnabled = False : Exit Sub
        PageWizard.CurrentPage.FinishEnabled = True
    End Sub

   
    ''' <summary>
    ''' The fields are always loaded, but the id combo is rebuilt only when param is 1.
    ''' </summary>
    Private Sub activatePage1(ByVal Name As String, ByVal param As Integer)
        Dim pFld As IField
        Dim pfl As IFeatureLayer
        Dim ipc1 As IFeatureClass
        Dim pFieldsCo As IFields
        Dim i As Integer
        pFld = Nothing
        pfl = App.LayerLookup.getFeatureLayer_reload(Name)
        ipc1 = pfl.FeatureClass
        pFieldsCo = ipc1.Fields
        If param = 1 Then
            Me.cmbIdField.Items.Clear()
            For i = 0 To pFieldsCo.FieldCount - 1
                pFld = pFieldsCo.Field(i)
                ' In the esriFieldType enumeration SmallInteger through String are 0 to 4. Only
                ' numeric and string fields are offered; date, object id, geometry and later types
                ' are skipped.
                If pFld.Type <= esriFieldType.esriFieldTypeString Then
                    Dim z As Integer = cmbIdField.Items.Add(pFld.Name)
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Changing the second layer only re-evaluates Finish.
    ''' </summary>
    Private Sub activate_page2(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondLayerComboBox.SelectedIndexChanged
        validate_wizard5_finish()
    End Sub

End Class
End Namespace
