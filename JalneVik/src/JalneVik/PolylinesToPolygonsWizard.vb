' Runs a two-page wizard that turns the polylines of a map layer into a new polygon feature class
' and adds the result to the focus map. The constructor fills the layer list, and the layer page
' enables Next only once a layer and an output class are both chosen. Entering the options page
' and every tolerance edit recompute whether Finish is enabled. Finish optionally deletes an
' existing output, runs the conversion with the chaining and tolerance settings, and reports the
' outcome in a result form before closing.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class PolylinesToPolygonsWizard

    ''' <summary>
    ''' Output dataset description, read after SelectOutputClass succeeds and used at Finish for the
    ''' target name, the replace flag and the location passed to DeleteExistingClass.
    ''' </summary>
    Private _featClass As App.AppContext.DatasetNameInfo
    Private _fname As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        'Make really sure that all controls have been drawn before doing the work in this module
        System.Windows.Forms.Application.DoEvents()
        'Este llamado es exigido por el Diseñador de Windows Form.
        InitializeComponent()

        'fill the combo boxes with the layer objects
        Dim i As Integer
        ' The empty Collection created here is replaced by whatever GetLayerNames returns on the
        ' next lines.
        Dim lyrcoll As Collection = New Collection
        Dim layerKind As String = App.ResourceLoader.ane(9338)
        lyrcoll = App.LayerLookup.GetLayerNames(layerKind)
        ' A Nothing result and an empty collection get the same message and close the form before
        ' the combo box or help texts are filled.
        If lyrcoll Is Nothing Then
            Dim smesg As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        If lyrcoll.Count = 0 Then
            Dim smesg As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs 1 To Count; the empty case has
        ' already returned.
        For i = 1 To lyrcoll.Count
            LayerComboBox.Items.Add(lyrcoll.Item(i))
        Next i
        ' Both pages share one help text, copied from the layer page.
        Me.LayerPage.HelpText = App.ResourceLoader.ane(221293)
        Me.OptionsPage.HelpText = Me.LayerPage.HelpText
    End Sub


    Private Sub PolylinesToPolygonsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        ' F1 opens the same help topic as the wizard's help button.
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Dim helpTopic As String
            Dim hWnd As Integer = Handle.ToInt32()
            helpTopic = App.ResourceLoader.ane(221260)
            Call App.HelpNative.ShowHelp(hWnd, helpTopic)
        End If
    End Sub

#Region "Form Event Handlers"
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim hWnd As Integer = Me.Handle.ToInt32()
        Dim helpTopic As String = App.ResourceLoader.ane(221260)
        Call App.HelpNative.ShowHelp(hWnd, helpTopic)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the wizard; No leaves every entry as it was.
        Dim response As MsgBoxResult = MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, App.ResourceLoader.ane(203440))
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ' Wizard OnMove event

    Private Sub MainWizard_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' Finish depends on the layer selection and the tolerance fields, so it is recomputed on
        ' entry to the options page; moves to other pages leave it unchanged.
        If NewPage Is OptionsPage Then
            ' check if we can enable the Finish button (because the user changed the tolerance)
            Call CheckEnableFinish()
        End If

    End Sub
#End Region

#Region "  Execute  "

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim tolerance As Double
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim chainArcs, useTolerance As Boolean
        Dim pWaitFrm As App.ResultLogoForm
        Dim pInFeatClass As IFeatureClass
        Dim pFeatLayer As IFeatureLayer
        Dim pResultFeatClass As IFeatureClass
        Dim CurrentApp, lpPath, strMsgbox, targetPolygonShapefile As String
        Dim logMessage As String
        Dim logFlag As Boolean
        Dim logDetail As String
        Try
            ' get all the data from the form
            CurrentApp = Me.Text
            ' The layer is found again by its display name at Finish time, so the combo text must
            ' match a name LayerLookup.GrabLayer accepts.
            lpPath = LayerComboBox.Text
            targetPolygonShapefile = _featClass.fullName
            ' The writable check runs only when classReplace is set. Otherwise the target path
            ' goes to ConvertPolylineToPolygon unchecked.
            If _featClass.classReplace Then
                'check if the path is writable
                If Not App.AppContext.DeleteExistingClass(_featClass.locationPath, _featClass.baseName, _featClass.locationCategory) Then
                    ' On failure the description turns red and the result path is cleared, and the
                    ' wizard stays open so another output can be picked.
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.ane(203465) & _featClass.fullName & App.ResourceLoader.ane(203500)
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' check the tolerances
            If Me.ForceCheckBox.Checked Then
                useTolerance = True
                tolerance = System.Convert.ToDouble(Me.ToleranceTextBox.Text)
            Else
                useTolerance = False
            End If

            chainArcs = Me.ChainCheckBox.Checked
            strMsgbox = String.Empty

            pWaitFrm = New App.ResultLogoForm
            pWaitFrm.Text = CurrentApp
            logMessage = App.ResourceLoader.ane(155480)
            logFlag = True
            ' ShowMessage is called with flag True before the conversion, and every path that gets
            ' past this point, including the Catch block, later calls it with ane(54036), an empty
            ' detail and flag False.
            App.DialogHelper.ShowMessage(logMessage, CurrentApp, logFlag)

            ' make the polygons
            pResultFeatClass = Nothing
            ' The layer is looked up again from the combo text rather than reused from the
            ' selection handler, so it reflects the map at Finish time.
            pFeatLayer = App.LayerLookup.GrabLayer(lpPath)
            pInFeatClass = pFeatLayer.FeatureClass
            ' A Nothing result is treated as a failed conversion and takes the Else branch; a
            ' thrown exception goes to Catch instead.
            pResultFeatClass = App.FeatureClassBuilder2.ConvertPolylineToPolygon(pInFeatClass, targetPolygonShapefile, chainArcs, useTolerance, tolerance)
            If Not pResultFeatClass Is Nothing Then
                ' The new class is added to the focus map of the document read at the start of
                ' this method.
                App.LayerLookup.AddFeatureClassToMap(pResultFeatClass, pMap)
                pWaitFrm.ResultLabel.Text = App.ResourceLoader.ane(137087)
                logMessage = App.ResourceLoader.ane(54127)
                logFlag = True
                App.DialogHelper.ShowMessage(logMessage, CurrentApp, logFlag)
                logMessage = App.ResourceLoader.ane(54036)
                logDetail = ""
                logFlag = False
                App.DialogHelper.ShowMessage(logMessage, logDetail, logFlag)
            Else
                If strMsgbox = String.Empty Then
                    pWaitFrm.ResultLabel.Text = App.ResourceLoader.ane(203690)
                Else
                    pWaitFrm.ResultLabel.Text = strMsgbox
                End If
                logMessage = App.ResourceLoader.ane(54021)
                logFlag = True
                App.DialogHelper.ShowMessage(logMessage, CurrentApp, logFlag)
                logMessage = App.ResourceLoader.ane(54036)
                logDetail = ""
                logFlag = False
                App.DialogHelper.ShowMessage(logMessage, logDetail, logFlag)
            End If

            ' The result form opens at the wizard's top-left corner with the same owner, and
            ' ShowDialog blocks until it is dismissed; only then is the wizard closed.
            pWaitFrm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            pWaitFrm.Left = Me.Left
            pWaitFrm.Top = Me.Top
            pWaitFrm.Owner = Me.Owner
            pWaitFrm.ShowDialog()
            pWaitFrm.Dispose()
            Me.Close()
            Me.Finalize()

        Catch lbtnERR As Exception
            ' pWaitFrm is Nothing if the failure came before it was created, hence the check
            ' before Dispose. The wizard stays open so the entries can be changed and Finish tried
            ' again.
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            MsgBox(lbtnERR.Message, MsgBoxStyle.Critical, Me.Text)
            If Not pWaitFrm Is Nothing Then pWaitFrm.Dispose()
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

#End Region


#Region "Change Events"

    ''' <summary>
    ''' Picking a layer reveals the output controls and shows the units of the layer's spatial
    ''' reference in the label placed beside the tolerance box.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged

        Dim pInFeatClass As IFeatureClass
        Dim pFeatLayer As IFeatureLayer
        Dim GeODTS As IGeoDataset
        Dim pSpaRef As ISpatialReference2

        'set the settings
        Me.ResultLabel.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        'this gets the coordinate system in string format
        pFeatLayer = App.LayerLookup.GrabLayer(Me.LayerComboBox.Text)
        pInFeatClass = pFeatLayer.FeatureClass
        ' This assignment relies on the feature class also implementing IGeoDataset, which the COM
        ' interface query under Option Strict Off resolves at run time.
        GeODTS = pInFeatClass
        pSpaRef = GeODTS.SpatialReference
        Me.SpatialReferenceLabel.Text = App.NativeMethods.GetUnits(pSpaRef)

        Call CheckEnableShapeFile()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output class can only be chosen after a layer, so the button is refused while nothing
        ' is selected.
        If LayerComboBox.SelectedIndex < 0 Then
            Dim response As MsgBoxResult = MsgBox(App.ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(148))
            Exit Sub
        End If
        Dim dialogTitle As String = App.ResourceLoader.ane(203880)
        Dim success As Boolean
        ' The wizard is passed as the owner of the selection dialog. A cancelled or failed
        ' selection clears the path text, which keeps Next disabled.
        success = App.AppContext.SelectOutputClass(dialogTitle, _featClass, Me)
        If success = True Then
            Me.txtResult.Text = _featClass.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        CheckEnableShapeFile()
    End Sub

    ''' <summary>
    ''' This sets NextEnabled on whichever page is current; both callers are layer-page controls.
    ''' </summary>
    Private Sub CheckEnableShapeFile()

        Dim sText As String = String.Empty

        If Me.LayerComboBox.SelectedIndex < 0 Then
            ' disable the Next button
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If Me.txtResult.Text = String.Empty Then
            ' disable the Next button
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        ' all the parameters are correct
        ' enable the Next button
        MainWizard.CurrentPage.NextEnabled = True

    End Sub

    Private Sub ToleranceTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim pTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        ' Setting Handled to True drops the typed character. Which characters are kept is decided
        ' by FilterNumericKey.
        eventArgs.Handled = App.NativeMethods.FilterNumericKey(pTextBox, KeyChar, False)
    End Sub

    ' check if the Finish button can be enabled (when the tolerance textbox is empty)
    Private Sub CheckEnableFinish()

        ' check if a layer is selected
        If Me.LayerComboBox.SelectedIndex < 0 Then
            ' Without a layer the conversion has no input, so Finish stays off whatever the
            ' options are.
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' check if the tolerance edit box is empty
        If Me.ForceCheckBox.Checked Then
            ' An empty tolerance blocks Finish only while the force option is checked, because
            ' otherwise the value is never read.
            If Me.ToleranceTextBox.Text = String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        ' all parameters are correctly set
        ' enable the Finish button
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub ToleranceTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceTextBox.TextChanged
        ' Each edit rechecks, so clearing the box disables Finish at once, and typing a character
        ' enables it again.
        Call CheckEnableFinish()
    End Sub

    Private Sub ForceCheckBox_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ForceCheckBox.CheckedChanged
        ' The units label is shown and hidden together with the tolerance box, since it only
        ' describes that value.
        If Me.ForceCheckBox.Checked Then
            Me.ToleranceTextBox.Visible = True
            Me.SpatialReferenceLabel.Visible = True
        Else
            Me.ToleranceTextBox.Visible = False
            Me.SpatialReferenceLabel.Visible = False
        End If
        ' Unchecking the box with an empty tolerance re-enables Finish, because the empty value no
        ' longer matters.
        Call CheckEnableFinish()
    End Sub

#End Region

End Class
End Namespace
