' Runs a two-page wizard that collects two layers, an output class and a snapping tolerance, then
' calls App.PolygonSnapper.SnapPoints2Points and adds the result to the focus map. The constructor
' fills both layer lists from App.LayerLookup and closes the form if either lookup yields nothing.
' The selection and output handlers call sSelect1 to gate Next on the first page, while the
' tolerance text and the move to the second page call sSelect to gate Finish.
' MainWizard_FinishClick reads the controls, fOutput and the chosen snap option, checks the inputs
' through App.KeyTable, runs the snap, and reports in a ResultLogoForm before closing.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ADF

Namespace JalneVik
Public Class SnapPointsWizard

    ''' <summary>
    ''' Holds the output chosen in cmdResultShape_Click. txtResult is disabled for typing and only
    ''' gets a name when SelectOutputClass returns True, so a non-empty txtResult means fOutput has been filled.
    ''' </summary>
    Private fOutput As App.AppContext.DatasetNameInfo

    Public Sub New()

        ' Pending window messages are processed before the controls are built by
        ' InitializeComponent.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim j As Integer
        Dim MyList As Collection
        MyList = New Collection

        ' Nothing and an empty collection are checked separately but handled the same way: a
        ' message, then Close and Return, so the rest of the constructor is skipped.
        MyList = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(16459))

        If MyList Is Nothing Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Return
        ElseIf MyList.Count = 0 Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Return
        Else
            ' The VB Collection is 1-based, so the loop runs from 1 to Count and copies every name
            ' in the lookup's order.
            For j = 1 To MyList.Count
                LayerList.Items.Add(MyList.Item(j))
            Next j
        End If

        ' The second list uses a different lookup key; a failure here still closes the form even
        ' though LayerList was already filled.
        MyList = App.LayerLookup.GetLayerNames(App.ResourceLoader.ane(111004))
        If MyList Is Nothing Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Return
        ElseIf MyList.Count = 0 Then
            MsgBox(App.ResourceLoader.ane(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(203980))
            Me.Close()
            Return
        Else
            For j = 1 To MyList.Count
                SecondLayerList.Items.Add(MyList.Item(j))
            Next j
        End If

        ' Both pages share one help text.
        FirstPage.HelpText = App.ResourceLoader.ane(272760)
        SecondPage.HelpText = FirstPage.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button, passing the form's window handle
    ''' as an Integer; any other key returns at once.
    ''' </summary>
    Private Sub IForm_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        If KeyCode <> System.Windows.Forms.Keys.F1 Then Exit Sub
        Dim intResult As Integer
        intResult = Me.Handle.ToInt32
        App.HelpNative.ShowHelp(intResult, App.ResourceLoader.ane(272717))
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim MyResult As Integer
        MyResult = Me.Handle.ToInt32
        App.HelpNative.ShowHelp(MyResult, App.ResourceLoader.ane(272717))
    End Sub


    ''' <summary>
    ''' Only a Yes answer closes the wizard; No leaves every choice as it was.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Response As MsgBoxResult

        Response = MsgBox(App.ResourceLoader.ane(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, App.ResourceLoader.ane(203440))

        If Response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Entering the second page runs sSelect, so Finish reflects the tolerance text already present
    ''' rather than waiting for it to be edited.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If NewPage Is SecondPage Then
            sSelect()
        End If

    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        'This is the finsish's button's sub
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        ' These host lookups sit outside the Try, so an exception from them is not handled by the
        ' Catch below.
        pApp = App.AppContext.MxApplication
        Dim pDocu As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pDocu = pApp.Document
        Dim myMap As IMap
        myMap = pDocu.FocusMap

        Try
            Dim DataTitle As String
            Dim LayerName As String
            Dim LayerName1 As String
            Dim layerTolerance As Double

            DataTitle = Me.Text

            LayerName = LayerList.Text
            LayerName1 = SecondLayerList.Text

            layerTolerance = Convert.ToDouble(ToleranceBox.Text)

            Dim PFeature As IFeatureClass
            Dim replaceResult As Boolean
            Dim PFeature1 As IFeatureClass
            Dim sExecute As String

            Dim sOutput As String
            ' fOutput is read without a check because Next stays disabled by sSelect1 until
            ' txtResult holds a name.
            sOutput = fOutput.fullName
            replaceResult = fOutput.classReplace

            ' When the output is to be replaced, DeleteExistingClass must succeed first. On failure the wizard
            ' stays open with the error shown in red, so another output can be chosen.
            If replaceResult = True Then
                If App.AppContext.DeleteExistingClass(fOutput.locationPath, fOutput.baseName, fOutput.locationCategory) = False Then
                    MainWizard.labDescription.Text = App.ResourceLoader.ane(203465) + fOutput.fullName + App.ResourceLoader.ane(203500)
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            'default snap
            Dim OptionV As Boolean
            Dim OptionE As Boolean
            ' Vertex alone gives OptionV True and OptionE False; Endpoint alone gives the reverse;
            ' any other state, including no option checked, turns both on.
            If Me.VertexOneOption.Checked = True Then
                OptionV = True
                OptionE = False
            ElseIf Me.EndpointOneOption.Checked = True Then
                OptionV = False
                OptionE = True
            Else
                OptionV = True
                OptionE = True
            End If
            Dim bsnapZ As Boolean

            bsnapZ = SnapZCheckBox.Checked

            Dim sMessage As String
            sMessage = String.Empty
            'Output Dialog
            Dim DB As New App.ResultLogoForm
            ' DB takes the wizard's caption and is created before the checks, so both the
            ' validation failure branch and the final report can show it.
            DB.Text = DataTitle

            PFeature = (App.LayerLookup.GrabLayer(LayerName)).FeatureClass
            PFeature1 = (App.LayerLookup.GrabLayer(LayerName1)).FeatureClass
            'check valid input shape

            If App.KeyTable.ew(PFeature, sMessage, PFeature1) = False Then
                DB.ResultLabel.Text = sMessage
                DB.StartPosition = FormStartPosition.Manual
                DB.Left = Me.Left - 20
                DB.Top = Me.Top - 20
                DB.Owner = Owner
                Dim checkResponse As DialogResult
                checkResponse = DB.ShowDialog
                DB.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            sExecute = App.ResourceLoader.ane(155480)
            ' From here each normal exit ends with a ShowMessage call using an empty title and
            ' False; the Catch does the same.
            App.DialogHelper.ShowMessage(sExecute, DataTitle, True)

            'checking number of input/insert feature records
            If App.KeyTable.gc(App.KeyTable.fc(100, PFeature.FeatureCount(Nothing))) = False Or _
                    App.KeyTable.gc(App.KeyTable.fc(100, PFeature1.FeatureCount(Nothing))) = False Then
                Dim pcMsgInfo As Boolean
                pcMsgInfo = App.NativeMethods.ht(DataTitle)
                sExecute = App.ResourceLoader.ane(54127)
                App.DialogHelper.ShowMessage(sExecute, DataTitle, True)
                App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
                DB.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If


            Dim pResultClass As IFeatureClass

            ' The parentheses pass PFeature and PFeature1 as expressions, so SnapPoints2Points cannot reassign
            ' these variables even if its parameters are ByRef.
            pResultClass = App.PolygonSnapper.SnapPoints2Points((PFeature), (PFeature1), sOutput, _
                layerTolerance, OptionV, OptionE, bsnapZ)

            ' On success the new class is added to the focus map read at the start, and DB reports
            ' the success text.
            If pResultClass IsNot Nothing Then
                App.LayerLookup.AddFeatureClassToMap(pResultClass, myMap)
                DB.ResultLabel.Text = App.ResourceLoader.ane(137087)
                sExecute = App.ResourceLoader.ane(54127)
                App.DialogHelper.ShowMessage(sExecute, DataTitle, True)
                sExecute = App.ResourceLoader.ane(54036)
                App.DialogHelper.ShowMessage(sExecute, "", False)
            Else
                ' A Nothing result shows sMessage if the earlier input check left text in it,
                ' otherwise a fixed resource message.
                If sMessage = String.Empty Then
                    DB.ResultLabel.Text = App.ResourceLoader.ane(203690)
                Else
                    DB.ResultLabel.Text = sMessage
                End If
                sExecute = App.ResourceLoader.ane(54021)
                App.DialogHelper.ShowMessage(sExecute, DataTitle, True)
                sExecute = App.ResourceLoader.ane(54036)
                App.DialogHelper.ShowMessage(sExecute, "", False)
            End If
            ' The final report sits exactly at the wizard's position; the wizard closes only after
            ' this modal dialog is dismissed.
            DB.StartPosition = FormStartPosition.Manual
            DB.Left = Me.Left
            DB.Top = Me.Top
            DB.Owner = Owner
            Dim response As DialogResult
            response = DB.ShowDialog
            DB.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        Catch ex As Exception
            ' Any exception in the Try, such as an unconvertible tolerance or a failing snap, is
            ' shown in a critical box and the wizard stays open for another attempt.
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            'this is the End of Command Process

            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Choosing the first layer shows the units of its spatial reference in UnitsLabel, reveals the
    ''' second-layer and output controls, and rechecks Next through sSelect1.
    ''' </summary>
    Private Sub LayerList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayerList.SelectedIndexChanged
        Dim pLayer As IFeatureLayer
        Dim pFClass As IFeatureClass
        pLayer = App.LayerLookup.GrabLayer(LayerList.Text)
        pFClass = pLayer.FeatureClass
        Dim sMess As String
        sMess = App.NativeMethods.GetUnits((CType(pFClass, IGeoDataset)).SpatialReference)
        Dim selSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        selSet = CType(pLayer, ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet

        UnitsLabel.Text = sMess

        Step1Label.Visible = True
        SecondLayerList.Visible = True
        cmdResultShape.Visible = True
        txtResult.Visible = True
        Step2Label.Visible = True
        sSelect1()
    End Sub

    Private Sub SecondLayerList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SecondLayerList.SelectedIndexChanged
        Dim pFClass, pFClass1 As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' pFClass comes from SecondLayerList and pFClass1 from LayerList, so the outer HasZ test
        ' is on the first-list layer.
        pFClass = (App.LayerLookup.GrabLayer(SecondLayerList.Text)).FeatureClass
        pFClass1 = (App.LayerLookup.GrabLayer(LayerList.Text)).FeatureClass
        If App.NativeMethods.HasZ(pFClass1) = True Then
            'z values will be handled
            If App.NativeMethods.HasZ(pFClass) = True Then
                SnapZCheckBox.Visible = True
            Else
                ' The box is unchecked as well as hidden, so a hidden box can never send bsnapZ =
                ' True. Z snapping is offered only when HasZ is True for both the target and the
                ' snap class.
                SnapZCheckBox.Checked = False
                SnapZCheckBox.Visible = False
            End If
        Else
            'no z values will be handled
            SnapZCheckBox.Checked = False
            SnapZCheckBox.Visible = False
        End If

        sSelect1()
    End Sub

    ''' <summary>
    ''' An output can be chosen only after a first layer is picked. A False return from
    ''' SelectOutputClass clears txtResult, which keeps Next disabled in sSelect1.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim cTitle As String
        If LayerList.SelectedIndex < 0 Then
            MsgBox(App.ResourceLoader.ane(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.ane(148))
            Exit Sub
        End If
        cTitle = App.ResourceLoader.ane(203880)
        If App.AppContext.SelectOutputClass(cTitle, fOutput, Me) = True Then
            txtResult.Text = fOutput.fullName
        Else
            txtResult.Text = String.Empty
        End If

        sSelect1()
    End Sub


    ''' <summary>
    ''' Next is enabled only when both lists have a selection and an output name is set; each failed
    ''' test disables it and returns, so the order of the tests does not change the result.
    ''' </summary>
    Private Sub sSelect1()
        If LayerList.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If SecondLayerList.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub ToleranceBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceBox.KeyPress
        Dim eventSender1 As System.Windows.Forms.TextBox = eventSender
        Dim KeyChar As Char = eventArgs.KeyChar
        ' Setting Handled to True drops the typed character, so FilterNumericKey decides which keys reach the
        ' box.
        eventArgs.Handled = App.NativeMethods.FilterNumericKey(eventSender1, KeyChar, False)
    End Sub

    Private Sub ToleranceBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceBox.TextChanged
        sSelect()
    End Sub

    ''' <summary>
    ''' Finish needs text that Double.TryParse accepts and a value other than zero. For example, "0"
    ''' or "abc" disable it, while "2.5" enables it and resets the description label to the page's
    ''' help text in the normal color, clearing the red error that FinishClick sets.
    ''' </summary>
    Private Sub sSelect()
        If ToleranceBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Dim dTolerance As Double
        If Not Double.TryParse(ToleranceBox.Text, dTolerance) OrElse dTolerance = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
