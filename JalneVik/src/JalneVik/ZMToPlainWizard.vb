' Wizard form that hands the chosen layer's feature class and an output path to
' FeatureClassBuilder2.checkVertexAttributes in "ZM_TO_PLAIN" mode, then adds the returned class
' to the focus map. The constructor fills cmbLay from LayerLookup and closes if no layers are
' found. Choosing a layer shows the output controls, cmdResultShape fills outputDataset through
' AppContext.showSaveShapeFile, and checkParams enables Finish only when a layer and an output are
' both set. FinishClick checks that a dataset to be replaced can be deleted, runs the export,
' reports through ResultLogoForm and DialogHelper.addLabelText, and closes.
Imports System.Collections.Generic
Imports App
Imports C = ESRI.ArcGIS.Catalog
Imports CatalogUI = ESRI.ArcGIS.CatalogUI
Imports Carto = ESRI.ArcGIS.Carto
Imports Catnames = ESRI.ArcGIS.Catalog
Imports D = ESRI.ArcGIS.Display
Imports env = ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactoryClass
Imports envGDB = ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactoryClass
Imports ETWControl = NorlaTro
Imports G = ESRI.ArcGIS.Geodatabase
Imports GP_Man = ESRI.ArcGIS.Geoprocessor.Geoprocessor
Imports GPT = ESRI.ArcGIS.Geoprocessing
Imports GTI = ESRI.ArcGIS.Geoprocessing.IGPTool
Imports R = ESRI.ArcGIS.Carto.FeatureLayerClass
Imports SUI = ESRI.ArcGIS.SystemUI

Namespace JalneVik
Public Class ZMToPlainWizard

    ''' <summary>
    ''' Set by showSaveShapeFile in cmdResultShape_Click and read at Finish, which is enabled only
    ''' after txtResult shows its fullName.
    ''' </summary>
    Private outputDataset As AppContext.DatasetNameInfo

    Public Sub New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'The graphic layers
        Dim layerNames As Collection = New Collection()


        'Get a list of the graphic layers present in TOC
        layerNames = LayerLookup.returnListOfLayersOfType("INPUT_FEATURES")

        ' Nothing and an empty list get the same notice, and the form closes without filling
        ' cmbLay.
        If (layerNames Is Nothing) Then
            MsgBox("TocHasNoLayers", MsgBoxStyle.OkOnly, "ExclamationBoxText")
            Me.Close()
            Exit Sub
        ElseIf (layerNames.Count = 0) Then
            MsgBox("TocHasNoLayers", MsgBoxStyle.OkOnly, "ExclamationBoxText")
            Me.Close()
            Exit Sub
        Else
            'Get the layers that are going to be used by the tool
            Dim i As Integer
            ' Collection items start at 1, hence 1 To Count.
            For i = 1 To layerNames.Count
                cmbLay.Items.Add(layerNames(i))
            Next i
        End If

#Region "Form Caption"
        Me.Text = "VelriVan.11.3 - Make Z and/or M values Plain - Step 1 of 2"
#End Region
#Region "Help Title and Text"
        Me.MainWizard.HelpTitle = "Make Z and/or M values Plain"
        Me.ResultPage.HelpText = "Specifies the layer to define the spatial reference to check the layer’s Input spatial reference against."
#End Region

    End Sub
    Private Sub MenuForm_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 and the Help button open the same topic; the window handle goes to HtmlHelp as a
            ' 32-bit Integer.
            Dim helpTopic As String = "1114008"
            HelpNative.HtmlHelp(Me.Handle.ToInt32(), helpTopic)
        End If

    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim helpTopic As String = "1114008"
        HelpNative.HtmlHelp(Me.Handle.ToInt32(), helpTopic)
    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim answer As MsgBoxResult

        ' Closes only on Yes; No keeps every entry as it is.
        answer = MsgBox("ED_5059", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ExclamationBoxText")
        If answer = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick


        'Variable for message output
        Dim useCaption As String = Me.Text

        Dim thisApplication As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim thisDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(thisApplication.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim thisMap As ESRI.ArcGIS.Carto.IMap = thisDocument.FocusMap

        Try

            'The input layer name
            Dim fullName As String = cmbLay.Text
            Dim shapeFile As String = outputDataset.fullName

            'Check if layer can be replaced
            If outputDataset.classReplace Then
                Dim canWrite As Boolean = AppContext.checkCanDelete(outputDataset.locationPath, outputDataset.baseName, outputDataset.locationCategory)
                If canWrite = False Then
                    MainWizard.labDescription.Text = "Cannot replace " & outputDataset.fullName & "."
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    checkParams()
                    Exit Sub
                End If
            End If
            Dim errorMessage As String = String.Empty

            'Create the result form
            Dim resultForm As New ResultLogoForm
            resultForm.Text = useCaption

            'Add it to the descriptions collection
            Dim Stitle As String = "Layer"
            Call DialogHelper.addLabelText(Stitle, useCaption, True)

            'Get the feature class
            Dim thisFeatureLayer As Carto.IFeatureLayer = LayerLookup.returnFCESRIlayer(fullName)
            Dim thisFC As G.IFeatureClass = thisFeatureLayer.FeatureClass
            ' A Nothing result is reported below as a failure.
            Dim lFeatureFC As G.IFeatureClass = FeatureClassBuilder2.checkVertexAttributes(thisFC, shapeFile, "ZM_TO_PLAIN")


            If (Not lFeatureFC Is Nothing) Then

                'Add the layer to the table of contents
                LayerLookup.addFCtoTOC(lFeatureFC, thisMap)

                'Display the description
                resultForm.ResultLabel.Text = "Result: Succesfully exported with vertex attributes"

                'Add the label text
                Call DialogHelper.addLabelText("Result", useCaption, True)
                Call DialogHelper.addLabelText("Separator", "", False)

            Else

                If errorMessage = String.Empty Then
                    resultForm.ResultLabel.Text = "Cancelled by the User."
                Else
                    resultForm.ResultLabel.Text = errorMessage
                End If

                'Add the label text
                Call DialogHelper.addLabelText("Failed", useCaption, True)
                Call DialogHelper.addLabelText("Separator", "", False)

            End If

            ' Placed at the wizard's own top-left corner and owned by the wizard's owner.
            resultForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner

            ' Blocks until the result form closes. A form shown with ShowDialog is not disposed on
            ' closing, hence the Dispose call after it.
            Dim myResult As System.Windows.Forms.DialogResult = resultForm.ShowDialog()
            resultForm.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception leaves the wizard open after a critical box showing the exception
            ' text; the descriptions still get their separator.
            Call DialogHelper.addLabelText("Separator", "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally

            'Final cleanup
            ' The document and map references are shared with the host and are left for it to manage.

        End Try

    End Sub

    Private Sub CmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output controls stay hidden until a layer is chosen; checkParams then rechecks
        ' Finish.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        checkParams()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object,
                                     ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' Without a chosen layer, no output is asked for.
        If cmbLay.SelectedIndex < 0 Then
            Dim answer As MsgBoxResult
            answer = MsgBox("ED_3750", MsgBoxStyle.OkOnly, "mMenuForm_0095")
            Exit Sub
        End If

        ' A cancelled save dialog clears txtResult, which turns Finish off through checkParams.
        If AppContext.showSaveShapeFile("Save consolidated Feature as shape", outputDataset, Me) Then
            txtResult.Text = outputDataset.fullName
        Else
            txtResult.Text = String.Empty
        End If

        checkParams()

    End Sub

    Private Sub checkParams()

        ' Finish needs both a selected layer and a non-empty output path; each failed check leaves
        ' Finish off and stops.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
