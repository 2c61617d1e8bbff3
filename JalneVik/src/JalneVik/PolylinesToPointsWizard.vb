' Converts the features of a polyline layer chosen by the user into a new point feature class and
' adds that class to the focus map. The constructor fills the layer list, and the output controls
' appear once a layer is picked. The output button fills gResultShape, and checkCriteriaNext
' enables Next only when both a layer and an output name are set. Moving to SecondPage runs
' checkCriteriaFinish. FinishClick turns the option controls into arguments for
' FeatureClassBuilder2.PolyFC2Points, adds any result to the map, shows a modal result dialog and
' then closes the wizard.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
Public Class PolylinesToPointsWizard

    ''' <summary>
    ''' Filled by AppContext.setResultFtCls in cmdResultShape_Click; FinishClick later reads its
    ''' fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private gResultShape As App.AppContext.DatasetNameInfo
    Private gResult As App.AppContext.DatasetNameInfo

    ''' <summary>
    ''' Pending window messages are processed before the controls are built. A Nothing list and an
    ''' empty list both show the same message and close the form, so cmbLay is only filled when at
    ''' least one layer is found.
    ''' </summary>
    Public Sub New()

        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim layerList As New Collection
        layerList = LayerLookup.getLayerList(ResourceLoader.GetString(9338))
        If layerList Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If layerList.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To layerList.Count
            cmbLay.Items.Add(layerList(i))
        Next

        FirstPage.HelpText = ResourceLoader.GetString(220506)
        ' Both pages show the same help text.
        SecondPage.HelpText = FirstPage.HelpText

    End Sub
    
#Region "Windows Controls"

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PolylinesToPointsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                HelpNative.HtmlHelp(Me.Handle.ToInt32, "GeoWizards.chm::/mid.htm")
        End Select
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the form; No leaves the wizard as it is.
        Dim result As MsgBoxResult = MsgBox("Close this window?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ET GeoWizards")
        If result = MsgBoxResult.Yes Then Me.Close()
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.HtmlHelp(Me.Handle.ToInt32, "GeoWizards.chm::/mid.htm")
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish is evaluated only on entry to SecondPage, and checkCriteriaFinish requires
        ' nothing beyond a selected layer.
        If nextPage Is SecondPage Then checkCriteriaFinish()
    End Sub

#End Region
 
#Region "Main code"

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap = pDoc.FocusMap()


        Try

            Dim theTitle As String = Me.Text

            Dim inputLayerName As String = cmbLay.Text

            Dim outPoint As String = gResultShape.fullName
            ' When the output is marked for replacement, the target must already exist in the
            ' geodatabase. Otherwise the error is shown in red, the output name is cleared so the
            ' user must choose it again, and nothing is written.
            If gResultShape.classReplace = True Then
                If App.AppContext.FileGDBFeatureClassExists(gResultShape.locationPath, gResultShape.baseName, gResultShape.locationCategory) = False Then
                    MainWizard.labDescription.Text = "Cannot overwrite feature class " & gResultShape.fullName & ": feature class does not exist!"
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim withDupl As Boolean = DuplicatesCheck.Checked
            Dim withPos As Boolean = PositionCheck.Checked

            Dim verts As String
            ' Vertices and the fallback branch pass the same resource string, so if no option is
            ' checked the run behaves like Vertices; Nodes passes a literal value instead.
            If VerticesOption.Checked Then
                verts = ResourceLoader.GetString(54356)
            ElseIf NodesOption.Checked Then
                verts = "Nodes"
            ElseIf MiddleOption.Checked Then
                verts = ResourceLoader.GetString(54545)
            Else
                verts = ResourceLoader.GetString(54356)
            End If

            Dim withAng As Boolean
            Dim fromWhere As String
            ' With the angle box cleared, withAng is False and fromWhere gets its own default
            ' value rather than either the start or the end choice.
            If AngleCheck.Checked = True Then

                withAng = True

                If StartOption.Checked Then
                    fromWhere = ResourceLoader.GetString(54567)
                Else
                    fromWhere = ResourceLoader.GetString(54576)
                End If

            Else
                withAng = False

                fromWhere = ResourceLoader.GetString(54642)               'Default
            End If


            Dim keepZM As Boolean = ZmCheck.Checked
            Dim errorMessage As String = String.Empty

            Dim form As New ResultLogoForm
            form.Text = theTitle
            Dim logMessage As String = "Start creation of point features from polylines"
            ' The first log entry carries the window title and True; the closing entries below
            ' pass an empty title and False.
            DialogHelper.writeLog(logMessage, theTitle, True)

            Dim pResultFC As IFeatureClass = Nothing

            ' The layer is looked up again by the combo text, so the selected name must still
            ' match a feature layer in the map.
            Dim pFlay As IFeatureLayer = LayerLookup.getFeatLayer(inputLayerName)
            Dim inFeat As IFeatureClass = pFlay.FeatureClass
            ' A Nothing return is treated as failure. The result dialog then shows a failure text,
            ' and no layer is added.
            pResultFC = FeatureClassBuilder2.PolyFC2Points(inFeat, outPoint, verts, withAng, fromWhere, withDupl, withPos, keepZM)
            If Not pResultFC Is Nothing Then
                LayerLookup.addFCtoMap(pResultFC, pMap)
                form.ResultLabel.Text = "The point features were successfully created."
                logMessage = "Added the result features to the map."
                DialogHelper.writeLog(logMessage, theTitle, True)
                logMessage = "The operation was completed."
                DialogHelper.writeLog(logMessage, "", False)
            Else
                If errorMessage = String.Empty Then
                    form.ResultLabel.Text = "The point feature class was not successfully created."
                Else
                    form.ResultLabel.Text = errorMessage
                End If
                logMessage = ResourceLoader.GetString(54021)
                DialogHelper.writeLog(logMessage, theTitle, True)
                logMessage = "The operation was completed."
                DialogHelper.writeLog(logMessage, "", False)
            End If

            ' The result dialog opens at the wizard's top-left corner and shares its owner.
            ' Because it is shown modally, the wizard closes only after the dialog is dismissed.
            form.StartPosition = FormStartPosition.Manual
            form.Left = Me.Left
            form.Top = Me.Top
            form.Owner = Me.Owner

            Dim dialogResult As System.Windows.Forms.DialogResult = form.ShowDialog()
            form.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' On any exception the closing log line is still written and the message is shown. The
            ' wizard stays open so the run can be retried with other settings.
            DialogHelper.writeLog("The operation was completed.", "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

#End Region

#Region "Check the input criteria"

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

        ' Picking a layer reveals the output controls. ZmCheck is shown only when the feature
        ' class is 3D or 4D.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pFlay As IFeatureLayer = LayerLookup.getFeatLayer(cmbLay.Text)
        Dim pFeatCls As IFeatureClass = pFlay.FeatureClass
        If NativeMethods.isFeatCls3D(pFeatCls) = True Or NativeMethods.isFeatCls4D(pFeatCls) = True Then
            ZmCheck.Visible = True
        Else
            ZmCheck.Visible = False
        End If

        Dim geoDS As IGeoDataset = CType(pFeatCls, IGeoDataset)
        Dim pSR As ISpatialReference2 = CType(geoDS.SpatialReference, ISpatialReference2)

        checkCriteriaNext()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output cannot be chosen before a layer. If setResultFtCls returns False, the output
        ' name is cleared, and the check below then disables Next.
        If cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult = MsgBox("No polyline layer was selected!", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        If App.AppContext.setResultFtCls("Point Feature", gResultShape, Me) = True Then
            txtResult.Text = gResultShape.fullName
        Else
            txtResult.Text = String.Empty
        End If

        checkCriteriaNext()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output name box is not empty; either
    ''' missing value disables it.
    ''' </summary>
    Private Sub checkCriteriaNext()

        Dim warningText As String = String.Empty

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
    Private Sub checkCriteriaFinish()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.FinishEnabled = True

    End Sub


    Private Sub chkvw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AngleCheck.CheckedChanged
        ' The start/end choice is only visible while angles are requested.
        If AngleCheck.Checked = True Then
            AngleGroup.Visible = True
        Else
            AngleGroup.Visible = False
        End If

    End Sub

    Private Sub VerticesOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticesOption.CheckedChanged
        ' PositionCheck is visible only while Vertices is the selected mode.
        If VerticesOption.Checked = True Then
            PositionCheck.Visible = True
        Else
            PositionCheck.Visible = False
        End If

    End Sub

#End Region
 
End Class
End Namespace
