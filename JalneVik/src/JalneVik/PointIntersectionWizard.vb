' A Windows Forms wizard takes two feature layers from the focused ArcMap map, a tolerance
' distance and an output feature class, then runs a point intersection through OutputBuilder and
' adds any result to the map. The constructor fills the first layer list. Choosing a first layer
' rebuilds the second list without it, sets the tolerance from that layer's XY tolerance and shows
' the remaining controls. Each selection, text or output change calls Commoncontrol_Condition,
' which enables Finish only when both layers, an output path and an accepted tolerance are
' present. The resultpath field is filled by the output button and read by the Finish handler, so
' an output must be chosen before Finish.
Imports NorlaTro


Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Display

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI

Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools

Imports App
Namespace JalneVik
Public Class PointIntersectionWizard
    ''' <summary>
    ''' Filled by AppContext.SelectOutputClass in cmdResultShape_Click and read by
    ''' MainWizard_FinishClick for the output name and replace details; until it is set, txtResult
    ''' stays empty and Finish stays disabled.
    ''' </summary>
    Dim resultpath As AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call


        Dim lc As Integer
        Dim layerNames As New Collection
        ' A Nothing result and an empty collection both lead to the same message and to closing
        ' the form.
        layerNames = LayerLookup.GetLayerNames(ResourceLoader.ane(129682))
        If layerNames Is Nothing Then
            Dim r As MsgBoxResult = MsgBox(("The current project does not contain shapefile layers(s) and Not Geodatabase feature layers."), , (ResourceLoader.ane(203980)))
            Me.Close()

            Exit Sub
        ElseIf layerNames.Count = 0 Then
            MsgBox(("The current project does not contain shapefile layers(s) and Not Geodatabase feature layers."), , (ResourceLoader.ane(203980)))
            Me.Close()
            Exit Sub
        Else
            ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
            For lc = 1 To layerNames.Count
                Dim ad As Integer = cmbLay.Items.Add(layerNames(lc))
            Next lc
        End If

        ' Commoncontrol_Condition puts this text back in the description label whenever the
        ' tolerance is accepted without a message.
        Me.WizardPage.HelpText = "Select feature as a first layer and second layer to perform point intersection."

    End Sub

    ''' <summary>
    ''' F1 and the wizard's Help button open the same topic, passing this form's window handle to
    ''' ShowHelp.
    ''' </summary>
    Private Sub PointIntersectionWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Dim i As Integer = Me.Handle.ToInt32()
                HelpNative.ShowHelp(i, ("Getting_Started_With_AIP_GEOWIZARDS.htm"))
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim i As Integer = Me.Handle.ToInt32()
        HelpNative.ShowHelp(i, ("Getting_Started_With_AIP_GEOWIZARDS.htm"))
    End Sub

#Region "Cancel_Form_Functionality"
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the form; any other answer leaves the wizard open.
        Dim r As MsgBoxResult = MsgBox("Are you sure you want to exit from this wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Point Intersection Wizard")
        If Not r = MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub
#End Region

#Region "Removed_Validations"

    ''' <summary>
    ''' The handler has an empty body, so moving between pages runs no checks of its own.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal _wppToShow As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

#End Region

#Region "MainExecutionFunctionality"
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pDoc.FocusMap
        Dim statusForm As ResultLogoForm = Nothing
        Try
            'global declarations
            Dim FirstInFuncText As String = Me.Text
            Dim layerName1 As String = Me.cmbLay.Text

            ' The output name is read before any replacement, so the same name is passed to
            ' PointIntersection after the old class is deleted.
            Dim resultname As String = resultpath.fullName
            ' If deleting the existing class fails, clearing txtResult and then calling
            ' Commoncontrol_Condition disables Finish until the user picks an output again.
            If resultpath.classReplace = True Then
                If AppContext.DeleteExistingClass(resultpath.locationPath, resultpath.baseName, resultpath.locationCategory) = False Then
                    MainWizard.labDescription.Text = "Feature Layer(s) not found in database : " & resultpath.fullName & " , Please create schema for this GEOWIZARD by running Create Schema GeoWizard "
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Commoncontrol_Condition()
                    Exit Sub
                End If
            End If
            Dim layerName2 As String = cmbLay1.Text
            Dim distance As Double
            If Me.FuzzyTextBox.Text <> String.Empty Then
                distance = Convert.ToDouble(Me.FuzzyTextBox.Text)
            Else
                distance = 0
            End If
            Dim errorMsg As String = String.Empty
            statusForm = New ResultLogoForm

            statusForm.Text = FirstInFuncText

            Dim OutFC As IFeatureClass = Nothing
            ' Layers are found by the names shown in the two combo boxes, and their feature
            ' classes are used from here on.
            Dim FeatureLayerobj As IFeatureLayer = LayerLookup.GrabLayer(layerName1)
            Dim inFeatureClass As IFeatureClass = FeatureLayerobj.FeatureClass
            Dim FeatureLayerobj1 As IFeatureLayer = LayerLookup.GrabLayer(layerName2)
            Dim inFeatureClass1 As IFeatureClass = FeatureLayerobj1.FeatureClass

            ' When this check fails, errorMsg is shown in the status form 20 pixels up and left of
            ' the wizard, and the wizard then closes.
            If KeyTable.ew(inFeatureClass, errorMsg, inFeatureClass1) = False Then
                statusForm.ResultLabel.Text = errorMsg
                statusForm.StartPosition = FormStartPosition.Manual

                statusForm.Left = Me.Left - 20
                statusForm.Top = Me.Top - 20
                statusForm.Owner = Me.Owner

                statusForm.ShowDialog()
                Me.Close()
                Me.Finalize()

                Exit Sub
            End If
            Dim systemMemory As String = "Double click to see in-built memory limit for Feature Class(s) driving the GeoWizard"
            Dim systemErrMsg As Boolean = True

            Call DialogHelper.ShowMessage(systemMemory, FirstInFuncText, systemErrMsg)
            ' Or, unlike OrElse, evaluates both sides, so both feature counts
            ' (FeatureCount(Nothing) counts every feature) are always computed. A failure on
            ' either layer ends the wizard.
            If KeyTable.gc((KeyTable.fc(100, inFeatureClass.FeatureCount(Nothing)))) = False Or KeyTable.gc((KeyTable.fc(100, inFeatureClass1.FeatureCount(Nothing)))) = False Then
                Dim blnDge As Boolean = NativeMethods.ht(FirstInFuncText)
                Dim errMsg As String = ResourceLoader.ane(54127)
                systemErrMsg = True
                DialogHelper.ShowMessage(errMsg, FirstInFuncText, systemErrMsg)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' A Nothing return means no output class was produced, and the map is left unchanged.
            OutFC = OutputBuilder.PointIntersection(inFeatureClass, inFeatureClass1, resultname, distance)
            If OutFC Is Nothing Then
                'Nothing Found
                If errorMsg = String.Empty Then 'no error message
                    ' The generic text appears only when errorMsg is still empty at this point.
                    statusForm.ResultLabel.Text = "No Common Target Intersection Found."
                Else
                    statusForm.ResultLabel.Text = errorMsg
                End If
                Dim sysMessage As String = ResourceLoader.ane(54021)
                Dim sysErrMsg As Boolean = True
                DialogHelper.ShowMessage(sysMessage, FirstInFuncText, sysErrMsg)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            Else
                ' The result is added to the map only when PointIntersection returns a class.
                LayerLookup.AddFeatureClassToMap(OutFC, pMap) 'get the feature class load it in ArcMap
                statusForm.ResultLabel.Text = "Overlay geoprocess completed successfully."

                Dim systemMessage As String = ResourceLoader.ane(54127)
                systemErrMsg = True
                DialogHelper.ShowMessage(systemMessage, FirstInFuncText, systemErrMsg)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            End If
            ' The status form opens at the wizard's top-left corner with the same owner. The
            ' wizard closes only after the modal dialog is dismissed.
            statusForm.StartPosition = FormStartPosition.Manual
            statusForm.Left = Me.Left
            statusForm.Top = Me.Top
            statusForm.Owner = Me.Owner
            Dim res = statusForm.ShowDialog()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Any exception in the Finish steps ends here and is shown in a message box titled
            ' with the form text.
            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, , Me.Text)

        Finally
            ' statusForm is created partway through the Try, so it is still Nothing if an
            ' exception occurs before that.
            If statusForm IsNot Nothing Then statusForm.Dispose()
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub


#End Region


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference

        Dim lc As Integer
        Dim layerNames As New Collection

        ' Clearing the text resets cmbLay1.SelectedIndex to -1, so Finish stays disabled until a
        ' second layer is chosen again. Leaving out the first layer's name stops the same layer
        ' from being picked twice.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty
        layerNames = LayerLookup.GetLayerNames(ResourceLoader.ane(129682))
        If layerNames IsNot Nothing Then
            For lc = 1 To layerNames.Count
                If Not cmbLay.Text = layerNames(lc).ToString Then
                    Dim ad As Integer = cmbLay1.Items.Add(layerNames(lc))
                End If
            Next lc
        End If

        ' Setting FuzzyTextBox.Text raises TextChanged, which re-runs Commoncontrol_Condition
        ' before the explicit call at the end of this handler.
        pFeatureLayer = LayerLookup.GrabLayer(Me.cmbLay.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        Dim dXYTolerance As Double = NativeMethods.XYTolerance(pFeatureClass)
        Me.FuzzyTextBox.Text = dXYTolerance.ToString(ResourceLoader.ane(227366))
        pGeoDataset = CType(pFeatureClass, IGeoDataset)
        pSpatialReference = pGeoDataset.SpatialReference


        ' The units label comes from the first layer's spatial reference, so the tolerance is read
        ' in that layer's units.
        Me.UnitsLabel.Text = NativeMethods.GetUnits(pSpatialReference)

        ' These controls are made visible here, after a first layer has been chosen.
        Me.labS1.Visible = True
        Me.cmbLay1.Visible = True
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labS3.Visible = True
        Me.FuzzyTextBox.Visible = True
        Me.UnitsLabel.Visible = True

        Commoncontrol_Condition()
    End Sub

#Region "OutputShapefileHandlingserr_Template"

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay1.SelectedIndexChanged
        Commoncontrol_Condition()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output class can be chosen only after a first layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim r As MsgBoxResult = MsgBox(("Please select proper shapefile layer name."), , ResourceLoader.ane(148))
            Exit Sub
        End If

        ' When selection fails or is cancelled, the empty result text keeps Finish disabled.
        If AppContext.SelectOutputClass("pLayer", Me.resultpath, Me) = True Then
            Me.txtResult.Text = resultpath.fullName
        Else
            Me.txtResult.Text = String.Empty

        End If

        Commoncontrol_Condition()
    End Sub

#End Region

#Region "PrivateSub_Handling_Controls_Complete_Status"


    Private Sub FuzzyTextBox_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FuzzyTextBox.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        ' FilterNumericKey decides whether the typed character is kept. Setting Handled to True
        ' drops the character before it reaches the box.
        eventArgs.Handled = NativeMethods.FilterNumericKey(txtBox, eventArgs.KeyChar, False)
    End Sub

    Private Sub FuzzyTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FuzzyTextBox.TextChanged
        Commoncontrol_Condition()
    End Sub

    'Control setting completion based on the user selection of shapefilename
    Private Sub Commoncontrol_Condition()
        ' The checks run in order, and the first one that fails disables Finish and returns
        ' without changing the description label.
        Dim msg As String = String.Empty
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.FuzzyTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' There are three outcomes. If the tolerance is accepted with a message, the message is
        ' shown in red but Finish is still enabled. If it is accepted with no message, the page
        ' help text is restored. If it is rejected, the message is shown in red and Finish is
        ' disabled.
        Dim toleranceAccepted As Boolean = AppContext.ValidateTolerance(Me.cmbLay.Text, Me.FuzzyTextBox.Text, msg)
        If toleranceAccepted = True Then
            If msg.Length > 0 Then
                Me.MainWizard.labDescription.Text = msg
                Me.MainWizard.labDescription.ForeColor = Color.Red
            Else
                Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
                Me.MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            End If
        Else
            Me.MainWizard.labDescription.Text = msg
            Me.MainWizard.labDescription.ForeColor = Color.Red
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' Reached only when every earlier check has passed.
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

#End Region

End Class
End Namespace
