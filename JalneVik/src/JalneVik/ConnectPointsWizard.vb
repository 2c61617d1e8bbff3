' A Windows Forms wizard that lets the user pick a point feature layer, define an output dataset
' and set a cut-off distance, a maximum number of points to process and a duplicates option, then
' connects the points and adds the result to the focused ArcGIS map. The constructor fills the
' layer list, and choosing a layer reveals the other inputs. cmdResultShape_Click fills
' _PointsLayer with the output definition. GiveMyMouse runs after each input change and enables
' Finish only when a layer, an output name and two numeric values are present. The Finish handler
' checks the input features and the point count, runs the processor, reports the outcome in a
' result form and closes the wizard.
Namespace JalneVik
Public Class ConnectPointsWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output dataset definition filled by CreateLayerDef in cmdResultShape_Click; the Finish
    ''' handler reads fullName, classReplace, locationPath, baseName and locationCategory from it.
    ''' </summary>
    Dim _PointsLayer As App.AppContext.DatasetNameInfo


    Public Sub New()

        ' Lets pending window messages be processed before the designer builds the controls.
        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '*
        ' load the input layers of this form
        '*
        Dim FeatureLayerCollection As New Collection

        ' The result replaces the empty Collection created above; a VB Collection is 1-based.
        FeatureLayerCollection = App.LayerLookup.GetFeatureLayers("Points")

        ' A missing collection and an empty one get the same message and close the form, since the
        ' wizard has nothing to work on without a point layer.
        If FeatureLayerCollection Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), , App.ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        ElseIf FeatureLayerCollection.Count = 0 Then
            MsgBox(App.ResourceLoader.GetString(203921), , App.ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        Else
            Dim i As Integer
            ' Items are added in collection order, so combo index 0 holds collection item 1.
            For i = 1 To FeatureLayerCollection.Count
                cmbLay.Items.Add(FeatureLayerCollection.Item(i))
            Next i
        End If

        Me.ConnectPage.HelpText = App.ResourceLoader.GetString(263904)
    End Sub

    ''' <summary>
    ''' F1 anywhere on the form opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub fGenerateholesFromPoly_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                App.HelpNative.ShowHelp(Me.Handle.ToInt32(), App.ResourceLoader.GetString(206172))
        End Select
    End Sub
    Private Sub WizardControl_OnHelpClick() Handles WizardControl.HelpClick
        App.HelpNative.ShowHelp(Me.Handle.ToInt32(), App.ResourceLoader.GetString(206172))
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes the form; No leaves every entered value in place.
    ''' </summary>
    Private Sub WizardControl_OnCancelClick() Handles WizardControl.CancelClick
        Dim iReponse As MsgBoxResult
        iReponse = MsgBox("Etes-vous sur de vouloir quitter cette application ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Connexion des Points")
        If iReponse = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens on page moves; input checks are done by GiveMyMouse.
    ''' </summary>
    Private Sub WizardControl_OnMoveNext(ByVal e As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext
    End Sub

    Private Sub WizardControl_OnFinishClick() Handles WizardControl.FinishClick
        ' The host application and its focused map are fetched first so the new output layer can
        ' be added to the map the user is viewing.
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(App.AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap

        Try
            '$$$ Connexion des Points
            Dim MyTitleConnectPoints As String = Me.Text
            '*
            '*Load PointsLayer
            '*
            Dim InputFeaturesName As String = cmbLay.Text
            Dim OutputFeaturesName As String = _PointsLayer.fullName

            ' A replaced output class is validated again before any work. On failure the message
            ' appears in red in the wizard's description, txtResult is cleared and the handler
            ' returns with the wizard still open.
            If _PointsLayer.classReplace = True Then
                If Not App.AppContext.ValidateFeatureClassName(_PointsLayer.locationPath, _PointsLayer.baseName, _PointsLayer.locationCategory) Then
                    WizardControl.labDescription.Text = App.ResourceLoader.GetString(203465) & _PointsLayer.fullName & App.ResourceLoader.GetString(203500)
                    WizardControl.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            '*
            '* Get the user input
            '*

            Dim dCutOffDistance As Double
            If Not CutOffTextBox.Text = String.Empty Then
                dCutOffDistance = System.Convert.ToDouble(CutOffTextBox.Text)
            Else
                dCutOffDistance = 0
            End If
            Dim iMaxFeaturesToProcess As Integer
            If Not NumPointsTextBox.Text = String.Empty Then
                ' The count must fit in an Int16, at most 32767. Larger text throws, and the Catch
                ' below ends the handler and reports the error.
                iMaxFeaturesToProcess = System.Convert.ToInt16(NumPointsTextBox.Text)
            Else
                ' Empty text defaults to processing 1 point.
                iMaxFeaturesToProcess = 1
            End If
            Dim NotifyUnconnectablePoints As String
            NotifyUnconnectablePoints = String.Empty
            Dim ProcessDupes As Boolean = DuplicatesCheckBox.Checked
            '*
            '* Load pointsFC et :
            '* test si la condition suivante est verifiée : Il existe au moins un ligne dans PointsLayer
            '*
            Dim FeatCleanLyr As New App.ResultLogoForm
            FeatCleanLyr.Text = MyTitleConnectPoints

            Dim FeatureConnectionPoint As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim pPointFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            pPointFeatureLayer = App.LayerLookup.FindLayer(InputFeaturesName)
            Dim InputFeatures As ESRI.ArcGIS.Geodatabase.IFeatureClass = pPointFeatureLayer.FeatureClass

            ' If the input check fails, the text in NotifyUnconnectablePoints is shown in the
            ' result form, offset 20 pixels up and left of the wizard. The wizard then closes
            ' without processing.
            If Not App.KeyTable.CheckInputFeatures(InputFeatures, NotifyUnconnectablePoints, Nothing) Then
                FeatCleanLyr.ResultLabel.Text = NotifyUnconnectablePoints
                FeatCleanLyr.StartPosition = FormStartPosition.Manual
                FeatCleanLyr.Left = Me.Left - 20
                FeatCleanLyr.Top = Me.Top - 20
                FeatCleanLyr.Owner = Owner

                Dim t_Results17 As DialogResult = FeatCleanLyr.ShowDialog
                FeatCleanLyr.Dispose()

                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            '*
            '* test si la condition suivante est verifiée : Il existe moins de 101 points
            '*
            App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(155480), MyTitleConnectPoints, True)
            ' GetSafeCount is given 100 and the layer's total feature count, and ShowThreshold
            ' decides whether to go on. If it returns False, the status window is closed, the
            ' closing status messages are shown and the wizard exits.
            If Not App.KeyTable.ShowThreshold(App.KeyTable.GetSafeCount(100, InputFeatures.FeatureCount(Nothing))) Then
                Dim bcancel As Boolean
                bcancel = App.NativeMethods.CloseWindowByTitle(MyTitleConnectPoints)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54127), MyTitleConnectPoints, True)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
                FeatCleanLyr.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' The processor returns the new feature class, or Nothing when no output was produced.
            FeatureConnectionPoint = App.ConnectPointsProcessor.ConnectPoints(InputFeatures, OutputFeaturesName, iMaxFeaturesToProcess, dCutOffDistance, ProcessDupes)

            ' On success the new class is added to the map and a success text is set. On Nothing
            ' the result form shows NotifyUnconnectablePoints when it holds text, otherwise a
            ' generic failure text.
            If Not (FeatureConnectionPoint Is Nothing) Then
                App.LayerLookup.RefreshNewLayer(FeatureConnectionPoint, pMap)
                FeatCleanLyr.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54127), MyTitleConnectPoints, True)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
            Else
                If NotifyUnconnectablePoints = String.Empty Then
                    FeatCleanLyr.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    FeatCleanLyr.ResultLabel.Text = NotifyUnconnectablePoints
                End If

                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54021), MyTitleConnectPoints, True)
                App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
            End If
            ' The final report sits exactly over the wizard, unlike the early report, which is
            ' offset by 20 pixels.
            FeatCleanLyr.StartPosition = FormStartPosition.Manual
            FeatCleanLyr.Left = Me.Left
            FeatCleanLyr.Top = Me.Top
            FeatCleanLyr.Owner = Owner

            Dim t_Results As DialogResult = FeatCleanLyr.ShowDialog
            FeatCleanLyr.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' Any exception, for example from number conversion or processing, repeats the closing
            ' status call used on the normal paths and shows the message. The wizard stays open.
            App.DialogHelper.ShowStatus(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Reads the chosen layer's spatial reference to show its linear unit name beside the cut-off
    ''' box, then makes the output and parameter controls visible and re-checks Finish.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim ipointFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim ipointFL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim idataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim ispref As ESRI.ArcGIS.Geometry.ISpatialReference
        With cmbLay
            ipointFL = App.LayerLookup.FindLayer(.Text)
        End With
        ipointFC = ipointFL.FeatureClass
        ' Assigning the feature class to IGeoDataset performs a COM interface query, giving access
        ' to its spatial reference.
        idataset = ipointFC
        ispref = idataset.SpatialReference

        UnitsLabel.Text = App.NativeMethods.GetLinearUnitTypeName(ispref)
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labS2.Visible = True
        CutOffTextBox.Visible = True
        UnitsLabel.Visible = True
        labS3.Visible = True
        NumPointsTextBox.Visible = True
        DuplicatesCheckBox.Visible = True
        GiveMyMouse()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output can be defined only after a layer is chosen; otherwise a message is shown and
        ' nothing changes.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.GetString(205145), , App.ResourceLoader.GetString(148))
            Exit Sub
        End If

        Dim DefaultName As String = App.ResourceLoader.GetString(203880)
        ' CreateLayerDef fills _PointsLayer, with this form as owner. On True txtResult shows the
        ' full name; otherwise it is cleared, which keeps Finish disabled.
        If App.AppContext.CreateLayerDef(DefaultName, _PointsLayer, Me) = True Then
            txtResult.Text = _PointsLayer.fullName
        Else
            txtResult.Text = String.Empty
        End If
        GiveMyMouse()
    End Sub

    ''' <summary>
    ''' Checks in order: layer selected, output name set, point count numeric, cut-off numeric. The
    ''' first failing check disables Finish and returns. Example: layer and output set, NumPoints
    ''' "50", CutOff "" gives IsNumeric("") = False, so Finish stays disabled.
    ''' </summary>
    Private Sub GiveMyMouse()
        If cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Not IsNumeric(NumPointsTextBox.Text) Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Not IsNumeric(CutOffTextBox.Text) Then
            WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        WizardControl.CurrentPage.FinishEnabled = True
    End Sub

    'allow user to type in only digit
    Private Sub NumPointsTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumPointsTextBox.KeyPress
        Dim KeyChar As Char
        Dim objtext As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        ' Setting Handled to True discards the key; FilterDigitKey decides this from the box and
        ' the character.
        eventArgs.Handled = App.NativeMethods.FilterDigitKey(objtext, KeyChar)
    End Sub

    Private Sub NumPointsTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumPointsTextBox.TextChanged
        ' Each edit re-evaluates whether Finish can be enabled.
        GiveMyMouse()
    End Sub

    'allow user to type in only a number
    Private Sub CutOffTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CutOffTextBox.KeyPress
        Dim KeyChar As Char
        Dim objtext As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        ' Same filtering approach as the point count box, but using the decimal filter.
        eventArgs.Handled = App.NativeMethods.FilterDecimalKey(objtext, KeyChar, False)
    End Sub

    Private Sub CutOffTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CutOffTextBox.TextChanged
        ' Each edit re-evaluates whether Finish can be enabled.
        GiveMyMouse()
    End Sub


End Class
End Namespace
