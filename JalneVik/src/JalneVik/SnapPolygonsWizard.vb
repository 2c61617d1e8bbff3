' A two-page wizard form that snaps the polygons of a chosen input layer against a second chosen
' layer, writes the result to a user-picked output dataset and adds that dataset to the focus map.
' The constructor fills the two layer combos. Selection and path events call ShowFinishWizPag to
' gate Next. Tolerance edits and page moves call EnableFinishWizPag to gate Finish. cPath is the
' shared state between the output-path button, which fills it, and FinishClick, which reads it.
' FinishClick checks the output target, spatial references and feature-count limits, runs the
' single or multipart snap, logs the outcome, shows a result form and closes the wizard.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports App
Namespace JalneVik
Public Class SnapPolygonsWizard
    ''' <summary>
    ''' Output dataset description filled by AppContext.SelectOutputPath in cmdResultShape_Click.
    ''' FinishClick reads fullName, classReplace, locationPath, baseName and locationCategory from
    ''' it, and ShowFinishWizPag keeps Next disabled until txtResult holds a chosen path.
    ''' </summary>
    Dim cPath As AppContext.DatasetNameInfo

    Sub New()

        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim Layers As New Collection
        Dim sFilter As String
        Dim i As Integer

        ' The first combo gets the layer names matched by a filter string read from resources; the
        ' returned VB Collection is 1-based, hence the loop from 1 to Count.
        sFilter = ResourceLoader.GetString(9171)
        Layers = LayerLookup.GetLayerNamesByType(sFilter)

        ' A missing list and an empty list get the same message, then the form closes and
        ' construction stops before the second combo is filled.
        If Layers Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If Layers.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        For i = 1 To Layers.Count
            cmbLay.Items.Add(Layers.Item(i))
        Next i

        ' The second combo is filled the same way with a different filter string, and the same
        ' empty-list handling applies.
        sFilter = ResourceLoader.GetString(111004)
        Layers = LayerLookup.GetLayerNamesByType(sFilter)

        If Layers Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If Layers.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        For i = 1 To Layers.Count
            LayerComboBox1.Items.Add(Layers.Item(i))
        Next i
        ' Both pages share one help text. EnableFinishWizPag copies CurrentPage.HelpText back into
        ' labDescription to replace an error message.
        Me.FirstPage.HelpText = ResourceLoader.GetString(289241)
        Me.SecondPage.HelpText = Me.FirstPage.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub SnapPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(289194))
        End Select
        Exit Sub
    End Sub

    Private Sub WizardControl_HelpClick() Handles WizardControl.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(289194))
    End Sub

    Private Sub WizardControl_CancelClick() Handles WizardControl.CancelClick


        ' Cancel needs a Yes in the confirmation box; No leaves the wizard open with its choices
        ' intact.
        Dim retValue As MsgBoxResult = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
        If retValue = MsgBoxResult.Yes Then Me.Close()
        Exit Sub
    End Sub

#Region "Page1"

    ''' <summary>
    ''' When the page passed to OnMoveNext is SecondPage, the Finish state is worked out again from
    ''' the tolerance text, so a tolerance typed earlier is taken into account.
    ''' </summary>
    Private Sub WizardControl_OnMoveNext(ByVal wizPage As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext

        If wizPage Is Me.SecondPage Then EnableFinishWizPag()

    End Sub

#End Region

#Region "Page2"

    Private Sub WizardControl_FinishClick() Handles WizardControl.FinishClick

        Dim p As IApplication
        p = CType(AppContext.MxApplication, IApplication)

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(p.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

        Dim focusMap As IMap = pMxDoc.FocusMap

        Dim frm As ResultLogoForm
        Dim sOperation As String

        Dim pOutputFeatureClass As IFeatureClass
        Dim rTolerance As Double
        Dim bSingle As Boolean
        Dim sInputFieldName As String
        Dim sClippingFieldName As String
        Dim sOutputPath As String

        Dim pCurrentFeatureLayer As IFeatureLayer
        Dim pCurrentFeatureClass As IFeatureClass
        Dim pClippingFeatureLayer As IFeatureLayer
        Dim pClippingFeatureClass As IFeatureClass

        Dim isEdgesOnly As Boolean
        Dim isVerticesOnly As Boolean
        Dim bResult As Boolean

        Dim sSnapOpt As String

        Dim sError As String
        Dim nSunView As Boolean
        Dim ret As String
        Dim sLog As String

        Try

            sOperation = Me.Text
            sInputFieldName = Me.cmbLay.Text
            sClippingFieldName = Me.LayerComboBox1.Text
            rTolerance = System.Convert.ToDouble(Me.ToleranceTextBox.Text)
            sOutputPath = Me.cPath.fullName
            ' When an existing class is to be replaced, the target must pass IsValidClass.
            ' Otherwise the error shows in red in the wizard description, the path box is cleared
            ' (which blocks Next), and the wizard stays open.
            If Me.cPath.classReplace Then
                If Not AppContext.IsValidClass(Me.cPath.locationPath, Me.cPath.baseName, Me.cPath.locationCategory) Then
                    WizardControl.labDescription.Text = ResourceLoader.GetString(203465) & cPath.fullName & ResourceLoader.GetString(203500)
                    WizardControl.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            'snap options
            If Me.VertexRadio.Checked Then
                isVerticesOnly = True
                isEdgesOnly = False
            ElseIf Me.EdgeRadio.Checked Then
                isVerticesOnly = False
                isEdgesOnly = True
            Else
                isVerticesOnly = True
                isEdgesOnly = True
            End If

            sSnapOpt = ResourceLoader.GetString(54356)

            ' bSingle ends up True only when InsertRadio is checked. VerticesRadio and every other
            ' choice give False, which routes the run to SnapPolygonsMultiPart below.
            bSingle = True
            If Me.InsertRadio.Checked Then
                bSingle = True
            ElseIf Me.VerticesRadio.Checked Then
                bSingle = False
            Else
                bSingle = False
            End If

            sError = String.Empty
            'apro la scheda di progress
            frm = New ResultLogoForm
            frm.Text = sOperation

            pOutputFeatureClass = Nothing

            ' Both layers are found by the text shown in their combos.
            pCurrentFeatureLayer = LayerLookup.GetLayerByName(sInputFieldName)
            pCurrentFeatureClass = pCurrentFeatureLayer.FeatureClass

            pClippingFeatureLayer = LayerLookup.GetLayerByName(sClippingFieldName)
            pClippingFeatureClass = pClippingFeatureLayer.FeatureClass

            ' On a spatial reference mismatch, the result form shows sError. It is placed 20
            ' pixels up and left of the wizard and shown modally, then the wizard closes without
            ' snapping or logging.
            If Not KeyTable.HaveSameSpatialReference(pCurrentFeatureClass, sError, pClippingFeatureClass) Then
                frm.ResultLabel.Text = sError
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = Me.Left - 20
                frm.Top = Me.Top - 20
                frm.Owner = Me.Owner
                Dim rf As DialogResult = frm.ShowDialog
                frm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            Else
                ret = ResourceLoader.GetString(155480)
                nSunView = True
                bResult = DialogHelper.AddLogMessage(ret, sOperation, nSunView)
                ' Each layer's total feature count, counted with no filter, goes with 100 to
                ' LimitCount and then IsAllowed. If either layer fails, the generated layer is
                ' deleted, the closing log entries are written and the wizard closes without
                ' showing the result form.
                If (Not KeyTable.IsAllowed(KeyTable.LimitCount(100, pCurrentFeatureClass.FeatureCount(Nothing))) Or Not KeyTable.IsAllowed(KeyTable.LimitCount(100, pClippingFeatureClass.FeatureCount(Nothing)))) Then
                    bResult = NativeMethods.DeleteGeneratedLayer(sOperation)
                    ret = ResourceLoader.GetString(54127)
                    nSunView = True
                    DialogHelper.AddLogMessage(ret, sOperation, nSunView)
                    DialogHelper.AddLogMessage(ResourceLoader.GetString(54036), "", False)
                    frm.Dispose()
                    Me.Close()
                    Me.Finalize()
                    Exit Sub
                End If

                If bSingle Then
                    pOutputFeatureClass = PolygonSnapper.SnapPolygons(pCurrentFeatureClass, pClippingFeatureClass, sOutputPath, rTolerance, isVerticesOnly, isEdgesOnly, bSingle)
                Else
                    pOutputFeatureClass = PolygonSnapper.SnapPolygonsMultiPart(pCurrentFeatureClass, pClippingFeatureClass, sOutputPath, rTolerance, isVerticesOnly, isEdgesOnly, bSingle, sSnapOpt, False)
                End If
            End If
            ' On success the output is added to the focus map and two log entries follow. The
            ' second entry has an empty operation and nSunView False, the same closing pair used
            ' by the failure and Catch paths.
            If Not (pOutputFeatureClass Is Nothing) Then
                LayerLookup.AddFeatureClassToMap(pOutputFeatureClass, focusMap)
                frm.ResultLabel.Text = ResourceLoader.GetString(137087)
                ret = ResourceLoader.GetString(54127)
                nSunView = True
                bResult = DialogHelper.AddLogMessage(ret, sOperation, nSunView)
                ret = ResourceLoader.GetString(54036)
                sLog = ""
                nSunView = False
                DialogHelper.AddLogMessage(ret, sLog, nSunView)
            Else
                ' With no output class, the text from the spatial-reference check is shown if one
                ' was set; otherwise a generic failure message appears.
                If sError = String.Empty Then
                    frm.ResultLabel.Text = ResourceLoader.GetString(203690)
                Else
                    frm.ResultLabel.Text = sError
                End If

                sLog = ResourceLoader.GetString(54021)
                nSunView = True
                bResult = DialogHelper.AddLogMessage(sLog, sOperation, nSunView)
                sLog = ResourceLoader.GetString(54036)
                ret = ""
                nSunView = False
                DialogHelper.AddLogMessage(sLog, ret, nSunView)
            End If
            ' The result form is placed at the wizard's top-left, shares its owner and is shown
            ' modally before the wizard closes.
            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top
            frm.Owner = Me.Owner
            Dim result As DialogResult = frm.ShowDialog
            frm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception, including an unparsable tolerance, logs the failure pair and shows
            ' the exception text. The wizard stays open so the user can correct the input.
            DialogHelper.AddLogMessage(ResourceLoader.GetString(54021), Me.Text, True)
            DialogHelper.AddLogMessage(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Choosing the input layer makes the second-step controls visible and re-checks whether Next
    ''' can be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbLay.SelectedIndexChanged

        StepOneLabel.Visible = True
        LayerComboBox1.Visible = True
        cmdResultShape.Visible = True
        txtResult.Visible = True
        StepTwoLabel.Visible = True

        ShowFinishWizPag()
        Exit Sub
    End Sub

    ''' <summary>
    ''' The units label is built from the spatial reference of the layer in cmbLay, the input layer,
    ''' not from the layer picked in this combo.
    ''' </summary>
    Private Sub LayerComboBox1_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles LayerComboBox1.SelectedIndexChanged

        Dim pFLay As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference
        Dim pFClass As IFeatureClass
        Dim pFeatSel As IFeatureSelection
        Dim sText As String

        pFLay = LayerLookup.GetLayerByName(Me.cmbLay.Text)

        pFClass = pFLay.FeatureClass
        pGeoDataset = CType(pFClass, IGeoDataset)
        pSpatRef = pGeoDataset.SpatialReference
        sText = NativeMethods.GetUnitDescription(pSpatRef)
        pFeatSel = CType(pFLay, IFeatureSelection)
        Me.UnitsLabel.Text = sText

        ShowFinishWizPag()
        Exit Sub
    End Sub


#End Region

    Private Sub cmdResultShape_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdResultShape.Click

        ' An output path can be chosen only after an input layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim dialogTitle As String = ResourceLoader.GetString(203880)

        ' If the dialog is cancelled or fails, the path box is cleared, so ShowFinishWizPag
        ' disables Next.
        If AppContext.SelectOutputPath(dialogTitle, cPath, Me) Then
            txtResult.Text = cPath.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ShowFinishWizPag()
        Exit Sub

    End Sub

#Region "common function"

    ''' <summary>
    ''' Next is enabled only when both combos have a selection and an output path is set. Each
    ''' failed check disables Next and returns at once.
    ''' </summary>
    Private Sub ShowFinishWizPag()

        If Me.cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.LayerComboBox1.SelectedIndex < 0 Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        WizardControl.CurrentPage.NextEnabled = True

        Exit Sub

    End Sub

    Private Sub ToleranceTextBox_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress

        Dim txtBox As TextBox = CType(eventSender, TextBox)
        ' FilterNumericKey decides whether the key is rejected; setting Handled to True keeps the
        ' character out of the box.
        eventArgs.Handled = NativeMethods.FilterNumericKey(txtBox, eventArgs.KeyChar, False)

    End Sub

    Private Sub ToleranceTextBox_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ToleranceTextBox.TextChanged

        EnableFinishWizPag()

    End Sub

    ''' <summary>
    ''' Finish depends only on the tolerance box being non-empty, not on the number parsing. The
    ''' description text and colour are also reset here, which clears the red error set by
    ''' FinishClick.
    ''' </summary>
    Private Sub EnableFinishWizPag()

        If Me.ToleranceTextBox.Text = String.Empty Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        WizardControl.labDescription.Text = WizardControl.CurrentPage.HelpText
        WizardControl.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        WizardControl.CurrentPage.FinishEnabled = True

    End Sub

#End Region


End Class
End Namespace
