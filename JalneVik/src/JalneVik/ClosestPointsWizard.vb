' Runs a wizard form that connects features of a chosen line layer, in one of three modes set by
' the string passed to the constructor. The constructor fills the layer list. Picking a layer
' reveals the output and cutoff controls. Choosing an output class fills outputClass and
' txtResult. ET_Enable_wizard1 enables Finish only once both a layer and an output are set, and
' ET_OK then reads this shared state, runs the matching connection routine, adds any result to the
' focus map and shows a result dialog before closing the wizard.
Option Explicit On

Imports App

Namespace JalneVik
Public Class ClosestPointsWizard
    ''' <summary>
    ''' Mode string that picks the captions, the help page and the connection routine. Any value
    ''' other than Points2Lines, Lines2Lines or Lines2Points keeps the designer captions and calls
    ''' no routine, so ET_OK takes its failure path.
    ''' </summary>
    Dim Fun As String

    Public Sub New(ByVal sFun As String)
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
        ' Erforderlicher Initialisierungsaufruf für den Windows-Formular-Designer.
        InitializeComponent()

        Fun = sFun

        Dim aLay As Collection = New Collection
        ' A Nothing and an empty collection are handled the same way: the user is told and the
        ' form closes before any controls are configured.
        aLay = LayerLookup.ET_GetAllLineLayerNames(ResourceLoader.GetString(16459))
        If aLay Is Nothing Then
            Dim uu As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ET_LanguageString("MsgText20"), MsgBoxStyle.OkOnly, ET_LanguageString("MsgText21"))
            Me.Close()
            Exit Sub
        ElseIf aLay.Count = 0 Then
            Dim uu As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ET_LanguageString("MsgText20"), MsgBoxStyle.OkOnly, ET_LanguageString("MsgText21"))
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For iLayer As Integer = 1 To aLay.Count
            Dim ob As Integer = cmbLay.Items.Add(aLay(iLayer))
        Next iLayer
        ' Only the two Lines modes show the option button, because only their routines take its
        ' checked state.
        If Fun = "Points2Lines" Then
            Me.OptionRadioButton.Visible = False
            Me.Text = ET_LanguageString("WizardSelection6")
            Me.WizardControl.HelpTitle = ET_LanguageString("WizardSelection6")
            Me.MainPage.HelpText = ET_LanguageString("MsgText33")
        ElseIf Fun = "Lines2Lines" Then
            Me.OptionRadioButton.Text = ET_LanguageString("textOption1")
            Me.OptionRadioButton.Visible = True
            Me.Text = ET_LanguageString("WizardSelection11")
            Me.WizardControl.HelpTitle = ET_LanguageString("WizardSelection11")
            Me.MainPage.HelpText = ET_LanguageString("MsgText34")
        ElseIf Fun = "Lines2Points" Then
            Me.OptionRadioButton.Text = ET_LanguageString("textOption1")
            Me.OptionRadioButton.Visible = True
            Me.Text = ET_LanguageString("WizardSelection44")
            Me.WizardControl.HelpTitle = ET_LanguageString("WizardSelection44")
            Me.MainPage.HelpText = ET_LanguageString("MsgText35")
        End If
    End Sub

    ''' <summary>
    ''' For the three known modes F1 opens that mode's page, and Lines2Points shares the
    ''' points-to-lines page.
    ''' </summary>
    Private Sub ClosestPointsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                If Fun = "Points2Lines" Then
                    HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Points_to_Lines.htm")
                ElseIf Fun = "Lines2Lines" Then
                    HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Linear_Objects_to_Others.htm")
                ElseIf Fun = "Lines2Points" Then
                    HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Points_to_Lines.htm")
                End If
        End Select
        ' For any other mode this falls back to the points-to-lines page, so F1 always opens some
        ' help page.
        If e.KeyCode = System.Windows.Forms.Keys.F1 AndAlso Fun <> "Points2Lines" AndAlso Fun <> "Lines2Lines" AndAlso Fun <> "Lines2Points" Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Points_to_Lines.htm")
        End If
    End Sub


    ''' <summary>
    ''' Unlike the F1 handler, this opens no page when the mode is not one of the three known
    ''' values.
    ''' </summary>
    Private Sub ET_Help() Handles WizardControl.HelpClick
        If Fun = "Points2Lines" Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Points_to_Lines.htm")
        ElseIf Fun = "Lines2Lines" Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Linear_Objects_to_Others.htm")
        ElseIf Fun = "Lines2Points" Then
            HelpNative.ShowHelp(Me.Handle.ToInt32, "Connect_Points_to_Lines.htm")
        End If
    End Sub

    'Abbruch
    Private Sub ET_Cancel() Handles WizardControl.CancelClick
        ' Closes only on Yes; No leaves the wizard open with all its entries intact.
        Dim Msg1 As MsgBoxResult = MsgBox(ET_LanguageString("MsgText1"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ET_LanguageString("MsgText2"))
        If Msg1 = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    '*****************************************************************************
    Private Sub WizardPage5_MoveNext(ByVal Page As NorlaTro.WizardPage) Handles WizardControl.OnMoveNext

    End Sub

    '*****************************************************************************
    'OK
    Private Sub ET_OK() Handles WizardControl.FinishClick
        Dim m_Application As ESRI.ArcGIS.Framework.IApplication = CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim document As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(m_Application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim oMap As ESRI.ArcGIS.Carto.IMap = document.FocusMap
        ' Any exception in this block turns the status message off and is shown to the user.
        Try
            Dim aTitel As String = Me.Text
            Dim sLay1 As String = Me.cmbLay.Text
            ' outputClass is only filled by cmdResultShape_Click. Finish is enabled only after txtResult
            ' is set there, because txtResult is disabled for typing.
            Dim m_sOutputFeatureClassName As String = Me.outputClass.fullName
            ' When the user chose to replace a class, that class must already exist. Otherwise a
            ' red message is shown, the chosen name is cleared and nothing runs.
            If Me.outputClass.classReplace = True Then
                If AppContext.ET_GeoDB_Fileobject_Exist(Me.outputClass.locationPath, Me.outputClass.baseName, Me.outputClass.locationCategory) = False Then
                    Me.WizardControl.labDescription.Text = ET_LanguageString("MsgText36") & Me.outputClass.fullName & ET_LanguageString("MsgText37")
                    Me.WizardControl.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' Passed only to the Lines2Lines and Lines2Points routines.
            Dim bConnectToWithoutLinks As Boolean = Me.OptionRadioButton.Checked
            '/ proove if text exist
            Dim aString As String = String.Empty
            Dim Diag1 As ResultLogoForm = New ResultLogoForm()
            Diag1.Text = aTitel
            Dim Result As System.Windows.Forms.DialogResult
            Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pFLay As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim bOK As Boolean
            Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
            Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope

            pFeatureClass = Nothing
            pFLay = LayerLookup.ET_GetFeatureLayerFromName(sLay1)
            pFClass = pFLay.FeatureClass
            ' When this check returns False, aString is shown in a result dialog placed 20 pixels
            ' up and left of the wizard, and the wizard closes without running anything.
            If KeyTable.ET_Text_Abfrage(pFClass, aString, Nothing) = False Then
                Diag1.ResultLabel.Text = aString
                Diag1.StartPosition = FormStartPosition.Manual
                Diag1.Left = Me.Left - 20
                Diag1.Top = Me.Top - 20
                Diag1.Owner = Me.Owner
                Result = Diag1.ShowDialog()
                Diag1.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            pGeoDS = pFClass
            pEnv = pGeoDS.Extent
            Dim maxSearch As Double
            ' Typed text is converted as it stands, so "250" gives 250.0. An empty box falls back
            ' to the fixed default. Text that does not parse throws, and the Catch below reports
            ' it.
            If CutOffTextBox.Text <> String.Empty Then
                maxSearch = Convert.ToDouble(CutOffTextBox.Text)
            Else
                maxSearch = 999999999999
            End If

            ' Turns the status message on for the run. The calls that pass resource 54036 with
            ' False turn it off again on every exit path below, including the Catch.
            bOK = DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(155480), aTitel, True)
            Dim bSuccess As Boolean
            Dim bET_IsInEdit As Boolean
            ' Checks the layer's feature count against the limit 100. If the result is not valid,
            ' the status is switched off and the wizard closes without connecting anything.
            If Not KeyTable.ET_IsValid(KeyTable.ET_LimitCheck(100, pFClass.FeatureCount(Nothing))) Then
                bET_IsInEdit = NativeMethods.ET_IsInEdit(aTitel)
                DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54127), aTitel, True)
                DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54036), "", False)
                Diag1.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub

            End If

            ' Each routine receives the input class, the output name and the search distance, and
            ' returns the new class or Nothing.
            If Fun = "Points2Lines" Then
                pFeatureClass = PointConnectionTools.ET_ConnectPointsToClosestLine(pFClass, m_sOutputFeatureClassName, maxSearch)
            ElseIf Fun = "Lines2Lines" Then
                pFeatureClass = PointConnectionTools.ET_ConnectToClosestPoint(pFClass, m_sOutputFeatureClassName, maxSearch, bConnectToWithoutLinks)
            ElseIf Fun = "Lines2Points" Then
                pFeatureClass = PointConnectionTools.ETC_ConnectLinearPoints(pFClass, m_sOutputFeatureClassName, maxSearch, bConnectToWithoutLinks)
            End If

            ' A returned class is added to the focus map with a success text. On Nothing, the text
            ' from aString is shown if it was filled, and a generic message otherwise.
            If Not pFeatureClass Is Nothing Then

                LayerLookup.ET_AddLayerToMap(pFeatureClass, oMap)
                Diag1.ResultLabel.Text = ET_LanguageString("MsgText38")
                bSuccess = DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54127), aTitel, True)
                bSuccess = DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54036), "", False)
            Else
                If aString = String.Empty Then
                    Diag1.ResultLabel.Text = ET_LanguageString("MsgText22")
                Else
                    Diag1.ResultLabel.Text = aString
                End If
                bSuccess = DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54021), aTitel, True)
                DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54036), "", False)
            End If
            ' The final dialog opens exactly over the wizard and has the same owner, so it stays
            ' in front of the host window.
            Diag1.StartPosition = FormStartPosition.Manual
            Diag1.Left = Me.Left
            Diag1.Top = Me.Top
            Diag1.Owner = Me.Owner
            Result = Diag1.ShowDialog()
            Diag1.Dispose()
            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Switches the status message off first, so a failure never leaves it showing behind
            ' the error box.
            DialogHelper.ET_FehlerMeldung_ein(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.

        End Try

    End Sub

    '*****************************************************************************
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Resolves the picked layer and shows the linear units of its spatial reference next to
        ' the cutoff box. It then reveals the output and cutoff controls and re-checks whether
        ' Finish may be enabled.
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim aLay As String = cmbLay.Text
        pFLayer = LayerLookup.ET_GetFeatureLayerFromName(aLay)
        cmbLay.Text = aLay
        pFClass = pFLayer.FeatureClass
        pGeoDS = pFClass
        pSpatialReference = pGeoDS.SpatialReference
        Me.UnitsLabel.Text = NativeMethods.ET_GetUNITSFromSpatialReference(pSpatialReference)
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labS2.Visible = True
        Me.CutOffTextBox.Visible = True
        Me.UnitsLabel.Visible = True
        ET_Enable_wizard1()

    End Sub

    ''' <summary>
    ''' Output class chosen by the user. ET_OK reads its fullName, classReplace and location fields.
    ''' </summary>
    Dim outputClass As AppContext.DatasetNameInfo
    '*****************************************************************************
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click

        ' An output class can only be chosen once a layer is selected. Otherwise the user is told
        ' and nothing changes.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim uu As Microsoft.VisualBasic.MsgBoxResult = MsgBox(ET_LanguageString("MsgText19"), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim sLayer As String = ET_LanguageString("Titel24")

        ' On success the full name goes into txtResult, which is what ET_Enable_wizard1 tests. On
        ' cancel or failure the box is cleared, so Finish turns off.
        If AppContext.GetShapeName(sLayer, outputClass, Me) = True Then
            Me.txtResult.Text = Me.outputClass.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        ET_Enable_wizard1()

    End Sub

    '*****************************************************************************
#Region "GK-Eingabe"

    ''' <summary>
    ''' Passes each typed character to GeoCheckKeyPressed. A True result sets Handled, which drops
    ''' the character from the cutoff box.
    ''' </summary>
    Private Sub txtCutOff_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CutOffTextBox.KeyPress
        Dim tb As System.Windows.Forms.TextBox = sender
        e.Handled = NativeMethods.GeoCheckKeyPressed(tb, e.KeyChar, False)
    End Sub

#End Region

    ''' <summary>
    ''' Finish is enabled only when both a layer is selected and txtResult holds a name. For
    ''' example, a layer with an empty result leaves it disabled, and no layer leaves it disabled
    ''' whatever txtResult holds.
    ''' </summary>
    Private Sub ET_Enable_wizard1()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
        Else
            If Me.txtResult.Text = String.Empty Then
                Me.WizardControl.CurrentPage.FinishEnabled = False
            Else
                Me.WizardControl.CurrentPage.FinishEnabled = True
            End If
        End If
    End Sub
End Class
End Namespace
