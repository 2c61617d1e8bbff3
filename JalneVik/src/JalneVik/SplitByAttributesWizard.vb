' Builds a wizard that takes a polygon layer from the current map and hands it, with a chosen
' field, a name prefix and a load flag, to BufferBuilder.SplitByAttributes. The constructor fills
' the layer combo. Choosing a layer reveals the other controls, copies the layer name into the
' prefix box and lists the layer's fields. The output picker fills the shared outputWorkspace, and
' updateDlg enables Finish only once a layer and a valid workspace both exist. Finish checks the
' source workspace and a feature-count limit, runs the split, reports the outcome in a
' ResultLogoForm and closes the wizard.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Editor
Imports ETGWCommonApp
Imports System.Data
Imports System.Windows.Forms
Imports App
Namespace JalneVik
Public Class SplitByAttributesWizard

    ''' <summary>
    ''' Filled by SaveAsFile in cmdResultShape_Click. updateDlg reads wsValid, and cmdFinish_Click
    ''' reads wsCategory and wsName, so Finish only ever sees a workspace the picker has accepted.
    ''' </summary>
    Dim outputWorkspace As App.AppContext.WorkspaceInfo


    '---------------------------------------------------------------------
    'Open the form
    '---------------------------------------------------------------------
    Public Sub New()

        MyBase.New()

        ' Lets pending window messages run before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim colLayers As New Collection

        'seleziono tutti i layers poligono
        colLayers = LayerLookup.GetFeatureLayersByShapeType("esriGeometryPolygon")

        ' A missing collection and an empty one both show the same message and leave the
        ' constructor before the combo is filled.
        If colLayers Is Nothing Then
            Dim s As MsgBoxResult
            s = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            Dim s As MsgBoxResult
            s = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        'aggiorno la combo con i layer
        For n = 1 To colLayers.Count
            ' Collection indexes start at 1, so the combo keeps the order that
            ' GetFeatureLayersByShapeType returned.
            Dim itemID As Integer = cmbLay.Items.Add(colLayers.Item(n))
        Next

        _wizardPage2.HelpText = ResourceLoader.GetString(232621)
    End Sub
    ''' <summary>
    ''' F1 opens the same help keyword as the wizard's help button.
    ''' </summary>
    Private Sub SplitByAttributesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                Call HelpNative.ShowChmFromKeyword(Me.Handle.ToInt32, ResourceLoader.GetString(232578))
        End Select
    End Sub

    Private Sub cmdHelp_Click() Handles _wizardControl2.HelpClick
        Call HelpNative.ShowChmFromKeyword(Me.Handle.ToInt32, ResourceLoader.GetString(232578))
    End Sub

    '---------------------------------------------------------------------
    'Close the form Wizard
    '---------------------------------------------------------------------
    Private Sub cmdCancel_Click() Handles _wizardControl2.CancelClick
        Dim s As MsgBoxResult
        s = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
        ' Any answer but Yes keeps the wizard open with its inputs intact.
        If s <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        Me.Close()
    End Sub

    Private Sub Wizard1_onMoveNext(ByVal wizardPage As NorlaTro.WizardPage) Handles _wizardControl2.OnMoveNext

    End Sub

    '---------------------------------------------------------------------
    ' Executes the process
    '---------------------------------------------------------------------
    Private Sub cmdFinish_Click() Handles _wizardControl2.FinishClick

        Dim bres As Boolean
        Dim msg As String
        Dim strTempResult As String

        Dim pApp As IApplication = App.AppContext.MxApplication
        Dim pDoc As IMxDocument
        pDoc = pApp.Document
        Dim pMap As IMap
        pMap = pDoc.FocusMap

        Try
            msg = Me.Text

            'get the layer's workspace and datasetname:
            strTempResult = cmbLay.Text
            Dim errMSG As String = String.Empty

            Dim prefix As String = String.Empty
            Select Case outputWorkspace.wsCategory
                Case ResourceLoader.GetString(127658)
                    prefix = ResourceLoader.GetString(62112)
                Case ResourceLoader.GetString(127691)
                    prefix = ResourceLoader.GetString(66182)
                Case ResourceLoader.GetString(127645)
                    prefix = ResourceLoader.GetString(68643)
                Case Else
                    prefix = ResourceLoader.GetString(68619)
            End Select


            Dim strSourceLayer As String = String.Empty
            Dim wizForm As New ResultLogoForm

            wizForm.Text = msg

            Dim lay1 As IFeatureLayer
            ' The layer is found again by the combo's displayed name, so the lookup depends on
            ' that text matching a map layer.
            lay1 = LayerLookup.GetFeatureLayer(strTempResult)
            Dim pDSTL As IFeatureClass
            pDSTL = lay1.FeatureClass

            ' When the workspace cannot be resolved, strSourceLayer carries the text to report.
            ' The result dialog opens 20 pixels up and left of the wizard, and the wizard closes
            ' without splitting.
            If KeyTable.GetWorkspaceName(pDSTL, strSourceLayer, Nothing) = False Then
                wizForm.ResultLabel.Text = strSourceLayer
                wizForm.StartPosition = FormStartPosition.Manual
                wizForm.Left = Me.Left - 20
                wizForm.Top = Me.Top - 20
                wizForm.Owner = Me.Owner
                wizForm.ShowDialog()
                wizForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If


            Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(155480), msg, True)

            ' The whole feature class is counted (no filter) and checked against a limit of 100
            ' through CheckMaxAttributesIntersections. When that is not allowed, the run is
            ' traced, the status bar is reset and the wizard closes without showing a result
            ' dialog.
            If KeyTable.IsAllowed(KeyTable.CheckMaxAttributesIntersections(100, pDSTL.FeatureCount(Nothing))) = False Then
                bres = NativeMethods.TraceOnFile(msg)

                Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54127), msg, True)
                Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54036), "", False)

                wizForm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' The output location is outputWorkspace.wsName, which cmdResultShape_Click fills through
            ' SaveAsFile. The prefix and field come straight from the page controls.
            bres = BufferBuilder.SplitByAttributes(pDSTL, outputWorkspace.wsName, Me._prefixTextBox2.Text, Me._fieldComboBox2.Text, Me._loadCheckBox2.Checked, pMap)

            If bres = True Then
                wizForm.ResultLabel.Text = ResourceLoader.GetString(137087)
                Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54127), msg, True)
                Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54036), "", False)
            Else
                ' On failure, a non-empty strSourceLayer is shown as the reason; otherwise a
                ' generic failure message is used.
                If strSourceLayer = String.Empty Then
                    wizForm.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    wizForm.ResultLabel.Text = strSourceLayer
                End If
                Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54021), msg, True)
                Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54036), "", False)


            End If

            ' The result dialog takes the wizard's position and owner, so it stays tied to the
            ' host window after the wizard closes.
            wizForm.StartPosition = FormStartPosition.Manual
            wizForm.Left = Me.Left
            wizForm.Top = Me.Top
            wizForm.Owner = Me.Owner
            wizForm.ShowDialog()
            wizForm.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' An exception clears the status bar and reports the message, but the wizard stays
            ' open so the inputs can be changed and Finish tried again.
            Call DialogHelper.WriteStatusBar(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' The prefix and field controls and the output controls stay hidden until a layer is chosen.
    ''' The prefix defaults to the layer name. Finish is then re-evaluated, because the layer
    ''' condition may now hold.
    ''' </summary>
    Private Sub Layer_Selected(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        _prefixLabel2.Visible = True
        _fieldLabel2.Visible = True
        _prefixTextBox2.Visible = True
        _fieldComboBox2.Visible = True


        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        _loadCheckBox2.Visible = True

        _prefixTextBox2.Text = cmbLay.Text
        aggiornaNomeFile(cmbLay.Text)


        updateDlg()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim strPath As String
        Dim retval As Boolean

        ' An output location is only offered after a layer is chosen. Finish needs both anyway.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If

        strPath = ResourceLoader.GetString(160156)

        retval = App.AppContext.SaveAsFile(strPath, outputWorkspace, Me)

        ' A cancelled or rejected save clears the path box, and updateDlg then reads wsValid to
        ' decide Finish.
        If retval = True Then
            txtResult.Text = outputWorkspace.wsName
        Else
            txtResult.Text = String.Empty
        End If

        updateDlg()
    End Sub

    ''' <summary>
    ''' Both checks must pass. For example, with a layer selected but no output chosen yet, wsValid
    ''' is False and Finish stays disabled.
    ''' </summary>
    Private Sub updateDlg()
        If cmbLay.SelectedIndex < 0 Then
            Me._wizardControl2.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If outputWorkspace.wsValid = False Then
            Me._wizardControl2.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me._wizardControl2.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the named layer. It clears first, so switching layers does not
    ''' pile up names from earlier layers.
    ''' </summary>
    Private Sub aggiornaNomeFile(ByVal stringTheme As String)
        Dim pMadidFeatureLayer As IFeatureLayer
        Dim idx As Integer

        Dim pField As IField = Nothing

        pMadidFeatureLayer = LayerLookup.GetFeatureLayer(stringTheme)

        Dim pFields As IFields
        Dim pDataset As IFeatureClass
        pDataset = pMadidFeatureLayer.FeatureClass
        pFields = pDataset.Fields

        'populate the combo 
        _fieldComboBox2.Items.Clear()

        For idx = 0 To pFields.FieldCount - 1

            pField = pFields.Field(idx)


            ' Blob and geometry fields are left out. For fields OBJECTID (OID), Shape (geometry)
            ' and NAME (text), the list becomes OBJECTID, NAME.
            If (pField.Type <> esriFieldType.esriFieldTypeBlob) And (pField.Type <> esriFieldType.esriFieldTypeGeometry) Then
                Dim itemID As Integer = _fieldComboBox2.Items.Add(pField.Name)

            End If

            ' The OID field becomes the default choice, so the field combo is never left blank
            ' when the layer has one.
            If (pField.Type = esriFieldType.esriFieldTypeOID) Then
                _fieldComboBox2.Text = pField.Name
            End If

        Next

    End Sub

    End Class
End Namespace
