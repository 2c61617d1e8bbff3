' This form is a wizard that builds a polygon feature class from a chosen line layer, optionally
' using a second point layer. The constructor fills two layer combo boxes, and choosing a line
' layer computes a default tolerance and its unit label. The user picks the output class through a
' dialog that fills pLayerName; SetFinishEnableState gates Next, and ShowButton gates Finish by
' testing the tolerance and matching coordinate systems. On Finish the output and the data are
' checked, AppPaths.CreatePolygonFromLine builds the class, the result is loaded into the focus
' map, and a modal ResultLogoForm reports the outcome before the wizard closes.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports App



Namespace JalneVik
Public Class BuildPolygonsWizard

    'Больше объявлений
    Private pLayerName As AppContext.DatasetNameInfo
    ''' <summary>
    ''' Auto tolerance computed for the line layer most recently selected in cmbLay.
    ''' </summary>
    Private TempFuzzy As Double

    ' Справочная система
    Private HelpString As String

    ''' <summary>
    ''' DoEvents lets pending window messages run before the controls are built.
    ''' </summary>
    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Collection
        Dim strQuery As String = ""
        ' Both lookups use the same empty query, and strQuery is reset before the second call, so
        ' the two combo boxes get the same list.
        colLayers = LayerLookup.GetLayerNames(strQuery)
        ' A missing or empty line-layer list closes the wizard from inside the constructor, since
        ' nothing could be built.
        If colLayers Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        ' Collection indexes are 1-based, hence 1 To Count.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next
        strQuery = ""
        colLayers = LayerLookup.GetLayerNames(strQuery)
        ' The point-layer list is optional; if it is empty, ShowButton keeps Finish disabled while
        ' the points option is checked.
        If Not colLayers Is Nothing Then
            If colLayers.Count <> 0 Then
                For i = 1 To colLayers.Count
                    cmbLay1.Items.Add(colLayers(i))
                Next
            End If
        End If
        HelpString = ""
        ' Both pages get the same help text, so the description ShowButton restores
        ' (CurrentPage.HelpText or HelpString) is the same on either page.
        ResultPage.HelpText = HelpString
        PointsPage.HelpText = HelpString
    End Sub

    ''' <summary>
    ''' Обработка нажатия клавиш в форме
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Блок кода проверяет нажание клавиши F1, последующая обработка обеспечивает отображение 
    ''' справки для данной формы
    ''' </remarks>
    Private Sub RezWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1                                                                ' F1 была нажата
                HelpNative.ShowChmHelp(Me.Handle.ToInt32, "")
        End Select
    End Sub

    ''' <summary>
    ''' Обработка кнопки "Справка" в визарде
    ''' </summary>
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowChmHelp(Me.Handle.ToInt32, "")
    End Sub


    ''' <summary>
    '''     Little message box asks if user really want to close the Wizard.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult

        ' Only an explicit Yes closes the wizard; any other answer leaves it open.
        response = MsgBox(copFrm.c07, MsgBoxStyle.Question + MsgBoxStyle.YesNo, copFrm.c08)
        If response <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Me.Close()
    End Sub

    'Обработчик нажатий на кнопки Далее и Назад.
    ''' <summary>
    '''     OnMoveNext event handler (the "Next" or "Back" button is pressed).
    ''' </summary>
    ''' <param name="sender">Sender object of the type of NorlaTro.WizardPage.</param>
    Private Sub MainWizard_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' The event fires for both Next and Back, so the Finish state is rechecked whenever the
        ' points page is the sender.
        If sender Is Me.PointsPage Then
            ShowButton()
        End If
    End Sub

    ''' <summary>
    ''' Finish steps, in order: resolve the layers, recheck a replaced output still exists, parse
    ''' the tolerance, check the output with KeyTable, check the feature count, build, load, and
    ''' report.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        ' Начнём с того что объявим все переменные
        Dim enAutobreak As Double ' Допуск на обрыв
        Dim bAddPoints As Boolean
        Dim strLayerFName As String
        Dim enSLpath As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim enSLfeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim ntLayerName As String
        Dim enLQpath As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim enLQfeatClass As IFeatureClass

        Dim cStrName As String
        Dim pMapDoc As IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        Dim enPNLfeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' Создадим указатель на глобалы
        Dim pApp As IApplication = CType(AppContext.MxApplication, IApplication)

        ' Присвоим значения переменным
        pMapDoc = CType(pApp.Document, IMxDocument)
        pMap = pMapDoc.FocusMap

        'Подготовка
        cStrName = Me.Text

        ntLayerName = Me.cmbLay.Text
        ' Resolves the line layer named in the combo box to its feature class, the source geometry
        ' for the build.
        enSLpath = LayerLookup.GrabLayer(ntLayerName)
        enSLfeatClass = enSLpath.FeatureClass
        enLQfeatClass = Nothing

        Dim strtemplateName As String = pLayerName.fullName
        ' When replacing an existing class, it is checked again because it could have been deleted
        ' since it was picked; txtResult is cleared so another name has to be chosen.
        If pLayerName.classReplace = True Then
            If Not AppContext.DoesFeatureClassExist(pLayerName.locationPath, pLayerName.baseName, pLayerName.locationCategory) Then
                MainWizard.labDescription.Text = "Выбранный Вами существующий слой """ & pLayerName.fullName & _
                        """ ранее был удален! Выберите пожалуйста другой слой или задайте новое имя"
                MainWizard.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        enAutobreak = Convert.ToDouble(_txtFuzzy.Text, copFrm.getRusCult)

        If _chkClean.Checked Then
            bAddPoints = True
        Else
            bAddPoints = False
        End If

        strLayerFName = String.Empty

        ' The point class is passed only when the option is checked and a layer is named;
        ' otherwise it stays Nothing for CreatePolygonFromLine.
        If _chkPoints.Checked Then
            If Not cmbLay1.Text = String.Empty Then
                strLayerFName = cmbLay1.Text
                enLQpath = LayerLookup.GrabLayer(strLayerFName)
                enLQfeatClass = enLQpath.FeatureClass
            End If
        End If

        ' Выводим результирующий слой
        Dim StrOutDSName As String = String.Empty
        Dim newFrm As New ResultLogoForm
        newFrm.Text = cStrName
        ' A False result means the output cannot be written: the message returned in StrOutDSName
        ' is shown 20 pixels up and left of the wizard, owned by the wizard's owner, and nothing
        ' is built.
        If Not KeyTable.CheckExist(enSLfeatClass, StrOutDSName, Nothing) Then
            newFrm.ResultLabel.Text = StrOutDSName
            ' эта часть отвечает за расположения нового окна по отношению
            ' к показанному
            newFrm.StartPosition = FormStartPosition.Manual
            newFrm.Left = Me.Left - 20
            newFrm.Top = Me.Top - 20
            newFrm.Owner = Me.Owner
            ' открываем сообщение
            Dim res1 As DialogResult = newFrm.ShowDialog
            newFrm.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        Else
            DialogHelper.AddToLogMessage(copFrm.AddLogMsg2, cStrName, True)
        End If
        ' The feature count of the line class goes through PercentOfVisibleDS with 100; if
        ' prFullCan rejects it, the undo buffer is written, the log records the outcome, and the
        ' wizard closes without building.
        If Not KeyTable.prFullCan(KeyTable.PercentOfVisibleDS(100, enSLfeatClass.FeatureCount(Nothing))) Then
            Dim ntStrRecom As Boolean
            ntStrRecom = NativeMethods.WriteUndoBuffer(cStrName)
            DialogHelper.AddToLogMessage(copFrm.AddLogMsg11, cStrName, True)
            DialogHelper.AddToLogMessage("", "", False)
            newFrm.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        Else
            ' A Nothing result means failure; StrOutDSName then holds the message to show, and if
            ' it is empty copFrm.c06 is shown instead.
            enPNLfeatClass = AppPaths.CreatePolygonFromLine(enSLfeatClass, strtemplateName, bAddPoints, enAutobreak, _
                                                             enLQfeatClass, StrOutDSName)
            If Not enPNLfeatClass Is Nothing Then
                ' пытаемся загрузить файл в карту или сцену
                LayerLookup.LoadDataIntoMap(enPNLfeatClass, pMap)
                newFrm.ResultLabel.Text = copFrm.labResCreate
                DialogHelper.AddToLogMessage(copFrm.AddLogMsg11, cStrName, True)
                DialogHelper.AddToLogMessage("", "", False)
            Else
                If StrOutDSName = String.Empty Then
                    newFrm.ResultLabel.Text = copFrm.c06
                Else
                    newFrm.ResultLabel.Text = StrOutDSName
                End If
                DialogHelper.AddToLogMessage(copFrm.AddLogMsg12, cStrName, True)
                DialogHelper.AddToLogMessage("", "", False)
            End If
        End If

        ' эта часть отвечает за расположения нового окна по отношению
        ' к показанному
        newFrm.StartPosition = FormStartPosition.Manual
        newFrm.Left = Me.Left
        newFrm.Top = Me.Top
        ' открываем сообщение
        Dim res2 As DialogResult = newFrm.ShowDialog
        newFrm.Dispose()
        Me.Close()
        ' The document and map references are shared with the host and are left for it to manage.
    End Sub


    ''' <summary>
    ''' Choosing a line layer shows the output controls and overwrites any typed tolerance with the
    ''' automatic one for that class.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Сделаем видимыми панель ввода имени и кнопку
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        'Теперь найдем нашего клиента
        Dim dLayerPath As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GrabLayer(cmbLay.Text)
        Dim theFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = dLayerPath.FeatureClass

        ' и его сразу определим в переменные коммон
        TempFuzzy = NativeMethods.GetAutoFuzzy(theFeatClass)
        _txtFuzzy.Text = TempFuzzy.ToString(copFrm.getRusCult)

        ' The feature class is cast to IGeoDataset to read its spatial reference, which sets the
        ' tolerance unit label.
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = theFeatClass
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference2 = pGeoDataset.SpatialReference
        _lblFuzzyUnits.Text = NativeMethods.AutoUnitsText(pSpatRef)
        SetFinishEnableState()
    End Sub

    Private Sub SetResultPath_Click(sender As Object, e As EventArgs) Handles cmdResultShape.Click

        ' Without a line layer, the output dialog is not opened.
        If cmbLay.SelectedIndex < 0 Then MsgBox("Выход из функции построение полигонов, на форме не выбран слой линий, повторите еще раз выполнение", MsgBoxStyle.OkOnly, "Предупреждение"): Exit Sub
        Dim SelectedName As String = "Место расположения нового объекта класса полигонов"
        ' Cancelling the dialog clears txtResult, which disables Next through
        ' SetFinishEnableState.
        If AppContext.QueryNewClassName(SelectedName, pLayerName, Me) Then
            txtResult.Text = pLayerName.fullName
        Else
            txtResult.Text = String.Empty
        End If
        SetFinishEnableState()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a line layer is selected and an output name is set; for example, a
    ''' chosen layer with a cancelled output dialog keeps Next disabled.
    ''' </summary>
    Private Sub SetFinishEnableState()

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

    ' Вносим ограничения на ввод в TextBox
    Private Sub txtFuzzy_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles _txtFuzzy.KeyPress
        ' Setting Handled to True drops the typed character, so CleanKeyPressForTextBox decides
        ' which keys reach the box.
        e.Handled = NativeMethods.CleanKeyPressForTextBox(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(sender As Object, e As EventArgs) Handles _txtFuzzy.TextChanged
        ' ShowButton changes FinishEnabled on the current page, so it runs only while the points
        ' page is shown.
        If MainWizard.CurrentPage Is Me.PointsPage Then
            ShowButton()
        End If
    End Sub

    ''' <summary>
    ''' Resetting the text also raises TextChanged, so on the points page ShowButton runs twice;
    ''' without a line layer only the check is repeated.
    ''' </summary>
    Private Sub btnFuzzyReset_Click(sender As Object, e As EventArgs) Handles _btnFuzzyReset.Click
        If Not (cmbLay.SelectedIndex = -1) Then
            ' Ставим допуск на обрыв на опперативность
            Dim dLayerPath As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GrabLayer(cmbLay.Text)
            Dim theFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = dLayerPath.FeatureClass
            Dim dAutoFuzzy As Double = NativeMethods.GetAutoFuzzy(theFeatClass)
            _txtFuzzy.Text = dAutoFuzzy.ToString(copFrm.getRusCult)
        End If
        ShowButton()
    End Sub

    ''' <summary>
    ''' The point-layer picker is shown only while the option is checked, and Finish is rechecked
    ''' because the option adds the point-layer check.
    ''' </summary>
    Private Sub chkPoints_CheckedChanged(sender As Object, e As EventArgs) Handles _chkPoints.CheckedChanged
        If _chkPoints.Checked Then
            labPntLayer.Visible = True
            cmbLay1.Visible = True
        Else
            labPntLayer.Visible = False
            cmbLay1.Visible = False
        End If
        ShowButton()
    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay1.SelectedIndexChanged
        ShowButton()
    End Sub

    ''' <summary>
    ''' The checks run in order (tolerance, then point layer, then coordinate system), and the first
    ''' failure leaves a red message and disables Finish.
    ''' </summary>
    Private Sub ShowButton()
        Dim ErrMsg As String = String.Empty
        If cmbLay.SelectedIndex <> -1 Then
            ' When no line layer is selected, the tolerance test is skipped.
            Dim RndOK As Boolean = AppContext.TestRoundness(cmbLay.Text, _txtFuzzy.Text, ErrMsg)
            If RndOK Then
                ' A passing test can still return a message, shown in red as a warning, while
                ' Finish stays reachable.
                If ErrMsg.Length > 0 Then
                    MainWizard.labDescription.Text = ErrMsg
                    MainWizard.labDescription.ForeColor = Color.Red
                Else
                    MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
                    MainWizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                MainWizard.labDescription.Text = ErrMsg
                MainWizard.labDescription.ForeColor = Color.Red
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        If _chkPoints.Checked Then
            If cmbLay1.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                ' Both layers are resolved again to compare their spatial references; a mismatch
                ' blocks Finish.
                Dim enSLpath As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GrabLayer(cmbLay.Text)
                Dim enSLfeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = enSLpath.FeatureClass
                Dim pSDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = enSLfeatClass
                Dim pSGcs As ESRI.ArcGIS.Geometry.ISpatialReference = pSDataset.SpatialReference
                Dim enLQpath As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GrabLayer(cmbLay1.Text)
                Dim enLQfeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = enLQpath.FeatureClass
                Dim pLDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = enLQfeatClass
                Dim pLGcs As ESRI.ArcGIS.Geometry.ISpatialReference = pLDataset.SpatialReference
                If Not NativeMethods.IsEqualGcs(pSGcs, pLGcs) Then
                    MainWizard.labDescription.Text = "Выбранные слои не принадлежат одной системе координат"
                    MainWizard.labDescription.ForeColor = Color.Red
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                Else
                    MainWizard.labDescription.Text = HelpString
                    MainWizard.labDescription.ForeColor = SystemColors.ControlText
                End If
            End If
        End If
        ' Reached only when every check that applies has passed.
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
