' Builds a TIN-derived polygon output from a feature layer in the ArcMap focus map, using a chosen
' Z source plus azimuth and altitude angles. The constructor lists the eligible layers. Picking a
' layer fills the Z choices from that layer's fields, and the destination picker fills
' fResultShape. Next and Finish are enabled only once the layer, destination, Z field and both
' angles are set. FinishClick then clears any existing output, validates the input, runs the
' geoprocessing build, adds the result to the map and shows the outcome in a modal log form before
' the wizard closes.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports App
Namespace JalneVik
Public Class BuildPolygonZTINWizard
    Inherits System.Windows.Forms.Form

    'VARIABILI di PROGETTO
    Dim fResultShape As AppContext.DatasetNameInfo
    Dim fAuxShape As AppContext.DatasetNameInfo
    Dim sAuxName As String

    ''' <summary>
    ''' GetLayerNames receives the localised filter string and returns Nothing or a Collection of
    ''' layer names. Both a missing collection and an empty one show the same message, close the
    ''' form and skip filling cmbLay.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Collection
        Dim sFilter As String = ResourceLoader.LocaliseString(111004)
        colLayers = LayerLookup.GetLayerNames(sFilter)
        If colLayers Is Nothing Then
            MsgBox(ResourceLoader.LocaliseString(203921), MsgBoxStyle.OkOnly, ResourceLoader.LocaliseString(203980))
            Me.Close()
            Return
        End If
        If colLayers.Count = 0 Then
            MsgBox(ResourceLoader.LocaliseString(203921), MsgBoxStyle.OkOnly, ResourceLoader.LocaliseString(203980))
            Me.Close()
            Return
        End If

        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next

        ResultPage.HelpText = ResourceLoader.LocaliseString(312155)
    End Sub

#Region "Common events"
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub WizardPolygonHillshade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.WinhelpID(Me.Handle.ToInt32, ResourceLoader.LocaliseString(312079))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        HelpNative.WinhelpID(Me.Handle.ToInt32, ResourceLoader.LocaliseString(312079))
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim t As MsgBoxResult

        ' Only a Yes answer closes the form; No leaves the wizard and its entries unchanged.
        t = MsgBox(ResourceLoader.LocaliseString(203355), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceLoader.LocaliseString(203440))
        If t = MsgBoxResult.Yes Then
            Me.Close()
        Else : Return
        End If

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Leaving FieldPage re-runs SetModify, so the Finish state matches the current layer, Z
        ' field and angle entries.
        If page Is FieldPage Then SetModify()
    End Sub

    ''' <summary>
    ''' Steps run in this order: clear the old destination, read the inputs, validate the feature
    ''' class, start progress, build the output, display it, report and close. Any exception jumps
    ''' to Catch, which closes the progress dialog and leaves the wizard open.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick


        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)

        Dim pMxDocument As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDocument.FocusMap
        Dim sHead As String
        Dim pFLayer As IFeatureLayer
        Dim cLayName As String
        Dim pFClass As IFeatureClass
        Dim pTINFeatureClass As IFeatureClass
        Dim sAlt As Double
        Dim sAzi As Double
        Dim sMessage As String
        Dim sReturn As String

        Try
            sHead = Me.Text
            '========================================================
            'cmbLay punta sul poligonale
            cLayName = cmbLay.Text
            pFLayer = LayerLookup.RetrieveLayer(cLayName)
            pFClass = pFLayer.FeatureClass

            '''''''''''''''''''''''''''
            'strumenti di lettura e scrittura dati
            Dim sTinDatasetName As String
            Dim sZvalue As String
            Dim signDestOverwritePermission As Boolean

            sTinDatasetName = fResultShape.fullName
            signDestOverwritePermission = fResultShape.classReplace
            'cancella layer da toc di Arcmap per poterlo sovrascrivere
            If signDestOverwritePermission = True Then
                ' When replacement was allowed, the existing output is deleted before building. If
                ' the delete fails, the wizard shows a red message, empties the destination text
                ' and returns without closing, so the user can pick another destination.
                If Not AppContext.DeleteShape(fResultShape.locationPath, fResultShape.baseName, fResultShape.locationCategory) Then
                    MainWizard.labDescription.Text = ResourceLoader.LocaliseString(203465) & fResultShape.fullName & ResourceLoader.LocaliseString(203500)
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Return
                End If
            End If

            sZvalue = cmbZ.Text
            sAzi = Convert.ToDouble(AzimuthTextBox.Text)
            sAlt = Convert.ToDouble(AltitudeTextBox.Text)

            'form che fa da output log
            Dim cOutXML As New ResultLogoForm
            cOutXML.Text = sHead

            sReturn = String.Empty
            ' On failure ValidateFeatureClass leaves its message in sReturn. The log form shows
            ' that message 20 pixels above and left of the wizard, and the wizard then closes
            ' without building.
            If Not KeyTable.ValidateFeatureClass(pFClass, sReturn, Nothing) Then
                cOutXML.ResultLabel.Text = sReturn
                cOutXML.StartPosition = FormStartPosition.Manual
                cOutXML.Left = Me.Left - 20
                cOutXML.Top = Me.Top - 20
                cOutXML.Owner = Me.Owner
                cOutXML.ShowDialog()
                cOutXML.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If

            sMessage = ResourceLoader.LocaliseString(155480)
            Call DialogHelper.ProgressorDialog(sMessage, sHead, True)

            ' MakeONprogress gets the larger of 100 and the feature count: 40 features give 100,
            ' while 2500 give 2500. If it fails, the process named by the form title is killed,
            ' the progress dialog shows a message and is closed, and the wizard closes.
            If Not KeyTable.MakeONprogress(KeyTable.MathMax(100, pFClass.FeatureCount(Nothing))) Then
                Dim t As Boolean = NativeMethods.KillProcess(sHead)

                sMessage = ResourceLoader.LocaliseString(54127)
                Call DialogHelper.ProgressorDialog(sMessage, sHead, True)
                Call DialogHelper.ProgressorDialog(ResourceLoader.LocaliseString(54036), "", False)
                cOutXML.Dispose()
                Me.Close()
                Me.Finalize()
                Return
            End If

            ' The build returns Nothing on failure and may leave error text in sReturn. The
            ' selected Z field name, including the literal "Shape.Z", is passed through unchanged.
            pTINFeatureClass = AppPaths.BuildPolyTIN_Tool_Execute_GP_Version(pFClass, sTinDatasetName, sZvalue, sAzi, sAlt, sReturn)
            If Not pTINFeatureClass Is Nothing Then
                'DIsplay shapefile on map
                LayerLookup.DrawLayersOnView(pTINFeatureClass, pMap)

                ''log
                cOutXML.ResultLabel.Text = ResourceLoader.LocaliseString(137087)
                '''''''''''''''' update the progress dialog for waiting.
                sMessage = ResourceLoader.LocaliseString(54127)
                Call DialogHelper.ProgressorDialog(sMessage, sHead, True)
                Call DialogHelper.ProgressorDialog(ResourceLoader.LocaliseString(54036), "", False)

            Else
                'log
                If sReturn = String.Empty Then
                    cOutXML.ResultLabel.Text = ResourceLoader.LocaliseString(203690)
                Else
                    cOutXML.ResultLabel.Text = sReturn
                End If

                ''''''''''''''''update the progress dialog for waiting.
                sMessage = ResourceLoader.LocaliseString(54021)
                Call DialogHelper.ProgressorDialog(sMessage, sHead, True)
                Call DialogHelper.ProgressorDialog(ResourceLoader.LocaliseString(54036), "", False)
            End If

            ' This time the log form is placed exactly over the wizard and shares its owner.
            ' ShowDialog blocks until the user dismisses it.
            cOutXML.StartPosition = FormStartPosition.Manual
            cOutXML.Left = Me.Left
            cOutXML.Top = Me.Top
            cOutXML.Owner = Me.Owner
            Dim dr As DialogResult = cOutXML.ShowDialog
            cOutXML.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Closes any open progress dialog so it does not stay on screen after an error.
            Call DialogHelper.ProgressorDialog(ResourceLoader.LocaliseString(54036), "", False)
            MsgBox("Error: " & ex.Message)
        Finally
            ' This runs on every path, including the early Returns above.
            ' The document and map references are shared with the host and are left for it to manage.

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Choosing a layer reveals the destination controls and rebuilds the Z list for that layer. It
    ''' then re-evaluates the Next button, because the destination text may already be filled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        With Me
            .PopulateItemList(cmbLay.Text)
        End With
        'simulate change in save shape text
        txtResult_KeyPress()

    End Sub

    Private Sub cmdSRSFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' A destination can only be picked after a layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceLoader.LocaliseString(205145), MsgBoxStyle.OkOnly, ResourceLoader.LocaliseString(148))
            Return
        End If

        ' If the picker is cancelled, the text is emptied, which disables Next on the following
        ' check.
        If AppContext.GetFinUri(ResourceLoader.LocaliseString(203880), fResultShape, Me) Then
            txtResult.Text = fResultShape.fullName
        Else
            txtResult.Text = String.Empty
        End If

        'simulate change in Save shape text
        txtResult_KeyPress()

    End Sub
    ''' <summary>
    ''' Not an event handler; it is called by hand after layer or destination changes. Next is
    ''' enabled only when a layer is selected and the destination text is non-empty.
    ''' </summary>
    Private Sub txtResult_KeyPress()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Return
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Return
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills cmbZ with the possible height sources for the named layer. The shape field's geometry
    ''' definition decides whether "Shape.Z" is offered first. The Finally block releases the layer,
    ''' class, fields collection and the last field visited.
    ''' </summary>
    Private Sub PopulateItemList(ByVal cLayName As String)

        Dim pFLayer As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField = Nothing
        Dim pShapeField As IField
        Dim pGeometryDef As IGeometryDef

        Dim iShapeField, iIstance As Integer

        'cmbLay punta sul poligonale
        pFLayer = LayerLookup.RetrieveLayer(cLayName)
        pFClass = pFLayer.FeatureClass

        pFields = pFClass.Fields
        iShapeField = pFields.FindField(pFClass.ShapeFieldName)
        pShapeField = pFields.Field(iShapeField)
        pGeometryDef = pShapeField.GeometryDef

        Try

            ' Cleared first so switching layers does not pile up entries from earlier layers.
            cmbZ.Items.Clear()

            If pGeometryDef.HasZ Then
                cmbZ.Items.Add("Shape.Z")
            End If

            For iIstance = 0 To pFields.FieldCount - 1
                pField = pFields.Field(iIstance)
                ' In esriFieldType, the values below esriFieldTypeString are the numeric types
                ' (SmallInteger, Integer, Single, Double), so only numeric fields are listed.
                If pField.Type < esriFieldType.esriFieldTypeString Then
                    cmbZ.Items.Add(pField.Name)
                End If
            Next

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        Finally
            NativeMethods.ReleaseCOMObject(pFLayer)
            NativeMethods.ReleaseCOMObject(pFClass)
            NativeMethods.ReleaseCOMObject(pFields)
            NativeMethods.ReleaseCOMObject(pField)

        End Try

    End Sub

    Private Sub cmbZ_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        SetModify()
    End Sub
   

    Private Sub txtIPoint_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AzimuthTextBox.KeyPress
        Dim KeyChar As Char
        Dim TextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        ' Setting Handled to True discards the keystroke, so the helper's result decides whether
        ' the character reaches the text box. The altitude box uses the same rule.
        eventArgs.Handled = NativeMethods.IsStringNumerical87(TextBox, KeyChar, False)

    End Sub

    Private Sub txtIPoint_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AzimuthTextBox.TextChanged
        SetModify()
    End Sub

    Private Sub txtIDistance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltitudeTextBox.KeyPress
        Dim KeyChar As Char
        Dim TextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.IsStringNumerical87(TextBox, KeyChar, False)

    End Sub

    Private Sub txtIDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltitudeTextBox.TextChanged
        SetModify()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a Z source and a layer are selected and both the azimuth and
    ''' altitude texts are non-empty. Each failed check disables Finish and returns early.
    ''' </summary>
    Private Sub SetModify()
        'enable / disable Finish button validation
        If cmbZ.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If
        'check for Azimuth and Altitude
        If AzimuthTextBox.Text = String.Empty Or AltitudeTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Return
        End If

        MainWizard.CurrentPage.FinishEnabled = True


    End Sub

End Class
End Namespace
