' A wizard that takes a layer, an output dataset, an optional spatial reference and a step
' distance, then builds a station-point feature class and adds it to the focus map. The
' constructor fills the layer list. Selecting a layer records its spatial reference and shows the
' output controls. The save dialog fills filDefinition. IsReadyFinal enables Next once a layer and
' an output exist, and IsReadyFinish enables Finish once a distance is entered. cmdFinal_Click
' then reads filDefinition, SpatialRef and the distance and hands them to PointStationProcessing.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Partial Public Class StationPointsWizard
    ''' <summary>
    ''' Filled by ShowSaveFileDialog in cmdResultShape_Click. cmdFinal_Click uses fullName as the
    ''' output class name and, when classReplace is set, uses locationPath, baseName and
    ''' locationCategory for an existence check.
    ''' </summary>
    Private filDefinition As App.AppContext.DatasetNameInfo
    ''' <summary>
    ''' Reset to the selected layer's reference whenever the layer changes, so a reference chosen
    ''' earlier in cmdSRef_Click is discarded. It is passed unchanged to PointStationProcessing.
    ''' </summary>
    Private SpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference

    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i As Integer
        Dim layerNames As New Collection
        ' Nothing and an empty collection are treated alike: the same message is shown and
        ' construction stops before the combo box is filled.
        layerNames = App.LayerLookup.GetLayerNames(App.ResourceLoader.GetString(9338))
        If layerNames Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If layerNames.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To layerNames.Count
            Me.LayerComboBox.Items.Add(layerNames(i))
        Next
        Me.LayerPage.HelpText = "This is a means to achieve clarity HCI1"
        Me.DistancePage.HelpText = Me.LayerPage.HelpText
    End Sub
    ''' <summary>
    ''' Despite its name, this handles KeyDown. F1 opens the same help topic as the wizard's Help
    ''' button.
    ''' </summary>
    Private Sub StationPointsWizard_Formclosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case eventArgs.KeyCode
            Case Keys.F1
                App.HelpNative.ShowHelp(Me.Handle.ToInt32, "Define_stations.htm")
        End Select
    End Sub
    Private Sub HELP1_CLICK() Handles MainWizard.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, "Define_stations.htm")
    End Sub
    Private Sub cmdCancel_Click() Handles MainWizard.CancelClick
        Dim answer As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, App.ResourceLoader.GetString(203440))
        If answer = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Finish is re-evaluated when the move-next event reports DistancePage, so a distance typed
    ''' earlier is taken into account.
    ''' </summary>
    Private Sub PageChanged(ByVal currentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If currentPage Is Me.DistancePage Then
            IsReadyFinish()
        End If
    End Sub
    Private Sub cmdFinal_Click() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Try
            Dim wizardTitle As String = Me.Text
            Dim Layername As String = Me.LayerComboBox.Text
            Dim ResultClass As String = Me.filDefinition.fullName

            ' With classReplace set, the target must already exist. If it doesn't, the error is
            ' shown in red, the output path is cleared and nothing is processed.
            If Me.filDefinition.classReplace = True Then
                If Not App.AppContext.DoesObjectClassExist(Me.filDefinition.locationPath, Me.filDefinition.baseName, Me.filDefinition.locationCategory) Then
                    MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & Me.filDefinition.fullName & App.ResourceLoader.GetString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim stepDistance As Double = Convert.ToDouble(Me.DistanceTextBox.Text)
            Dim resulttext As String = String.Empty

            Dim frmres As New App.ResultLogoForm
            frmres.Text = wizardTitle
            Dim retResultClass As IFeatureClass = Nothing
            Dim inputLayer As IFeatureLayer = App.LayerLookup.GetLayer_Containing_Objectclass(Layername)
            Dim layclass As IFeatureClass = inputLayer.FeatureClass
            ' Raises a status message before processing. Every later path, whether success,
            ' failure or exception, raises the 54036 string with an empty title and False.
            App.DialogHelper.RaiseString(App.ResourceLoader.GetString(155480), wizardTitle, True)
            ' A Nothing result is taken as failure. The result form then shows the failure string
            ' instead of adding a layer.
            retResultClass = App.OutputBuilder.PointStationProcessing(layclass, ResultClass, stepDistance, SpatialRef)
            If retResultClass IsNot Nothing Then
                ' The new class is added to the focus map taken from the host document at the
                ' start of this method.
                App.LayerLookup.AddGdbObjectClassTable(retResultClass, pMap)
                frmres.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.RaiseString(App.ResourceLoader.GetString(54127), wizardTitle, True)
                App.DialogHelper.RaiseString(App.ResourceLoader.GetString(54036), "", False)
            Else
                If Not resulttext = String.Empty Then
                    frmres.ResultLabel.Text = resulttext
                Else
                    frmres.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                End If
                App.DialogHelper.RaiseString(App.ResourceLoader.GetString(54021), wizardTitle, True)
                App.DialogHelper.RaiseString(App.ResourceLoader.GetString(54036), "", False)
            End If

            ' The result form opens modally at the wizard's top-left corner. The wizard closes
            ' only after that form is dismissed.
            With frmres
                .StartPosition = FormStartPosition.Manual
                .Left = Me.Left
                .Top = Me.Top
                .Owner = Owner
                Dim formResult As DialogResult = frmres.ShowDialog
            End With
            frmres.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            App.DialogHelper.RaiseString(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub
    ''' <summary>
    ''' Reads the spatial reference of the selected layer's feature class and shows its name and
    ''' units. It stores that reference as SpatialRef and reveals the output controls.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Dim inputLayer As IFeatureLayer = App.LayerLookup.GetLayer_Containing_Objectclass(Me.LayerComboBox.Text)
        Dim layclass As IFeatureClass = inputLayer.FeatureClass
        Dim spatialrefer As ISpatialReference = CType(layclass, IGeoDataset).SpatialReference
        Me.SpatialRefNameLabel.Text = spatialrefer.Name
        Me.SpatialRefDetailLabel.Text = App.NativeMethods.GetUnitFromSpatialReference(spatialrefer)
        Me.SpatialRef = spatialrefer
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.ResultPromptLabel.Visible = True
        IsReadyFinal()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output dataset can only be chosen after a layer is selected.
        If Me.LayerComboBox.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim ShapeFilter As String = App.ResourceLoader.GetString(203880)
        ' A cancelled dialog clears txtResult, and IsReadyFinal then disables Next.
        If App.AppContext.ShowSaveFileDialog(ShapeFilter, Me.filDefinition, Me) = True Then
            Me.txtResult.Text = Me.filDefinition.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        IsReadyFinal()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is present. Each failed
    ''' check exits early with Next disabled.
    ''' </summary>
    Private Sub IsReadyFinal()
        If Me.LayerComboBox.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub
    Private Sub txtDistance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DistanceTextBox.KeyPress
        Dim txtBox As TextBox = CType(eventSender, TextBox)
        ' Setting Handled to True suppresses the typed character, so rejected keys never reach the
        ' text box.
        eventArgs.Handled = App.NativeMethods.RejectNonNumericKey(txtBox, eventArgs.KeyChar, False)
    End Sub
    Private Sub txtDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DistanceTextBox.TextChanged
        IsReadyFinish()
    End Sub
    Private Sub cmdSRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SpatialRefButton.Click
        Dim inputLayer As IFeatureLayer = App.LayerLookup.GetLayer_Containing_Objectclass(Me.LayerComboBox.Text)
        Dim layclass As IFeatureClass = inputLayer.FeatureClass
        Dim spatialrefer As ISpatialReference = CType(layclass, IGeoDataset).SpatialReference
        ' The dialog starts from the layer's reference and keeps its XY, Z and M precision flags.
        Me.SpatialRef = App.NativeMethods.GetNewSpatialReference(spatialrefer, spatialrefer.HasXYPrecision, spatialrefer.HasZPrecision, spatialrefer.HasMPrecision, Me.Handle.ToInt32)

        If Not Me.SpatialRef Is Nothing Then
            ' Any choice that differs from the layer's reference is rejected. SpatialRef reverts
            ' to the layer's, a red message appears and Next is disabled, so in practice only a
            ' matching reference is kept.
            If Not App.NativeMethods.IsSameSpatialRef(spatialrefer, Me.SpatialRef) Then
                Me.SpatialRef = spatialrefer
                MainWizard.labDescription.Text = App.ResourceLoader.GetString(209651)
                MainWizard.labDescription.ForeColor = Color.Red
                Me.MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            ' On a matching reference, the page help text and default colour replace any earlier
            ' red error.
            MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
            MainWizard.labDescription.ForeColor = SystemColors.ControlText
            Me.SpatialRefDetailLabel.Text = App.NativeMethods.GetUnitFromSpatialReference(Me.SpatialRef)
            Me.SpatialRefNameLabel.Text = Me.SpatialRef.Name
        Else
            ' Nothing here means no new reference was returned, so the layer's own reference stays
            ' in effect.
            SpatialRef = spatialrefer
        End If

        IsReadyFinish()
    End Sub
    ''' <summary>
    ''' Finish depends only on the distance box being non-empty. When Finish is enabled, any red
    ''' error in the description label is also reset to the page's help text.
    ''' </summary>
    Private Sub IsReadyFinish()
        If Me.DistanceTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
