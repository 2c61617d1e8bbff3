' Builds a new feature class from the feature class of a chosen map layer, passing along the names
' of an elevation field, a measure field, or both, taken from that layer's numeric fields. The
' constructor fills the layer list. Choosing a layer reveals the output and option controls and
' loads both field lists, and the output button stores the target in g_ResultFeatureClass. Every
' change of layer, output, check box or field selection reruns EnableDisableFinishButton, so
' Finish is enabled only for a complete set of choices. FinishClick then calls
' FeatureClassBuilder2, adds any result to the focus map and reports the outcome in a modal result
' form before closing the wizard.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Namespace JalneVik
Public Class PointsToPointsZMWizard
    ''' <summary>
    ''' Output target chosen in cmdResultShape_Click; FinishClick reads its fullName, and uses
    ''' classReplace, locationPath, baseName and locationCategory to decide whether to validate the
    ''' name.
    ''' </summary>
    Private g_ResultFeatureClass As App.AppContext.DatasetNameInfo
    Private m_SourceFeatureClass As App.AppContext.DatasetNameInfo
    Private m_sSourceName As String

    ''' <summary>
    ''' If the layer lookup returns Nothing or an empty collection, the constructor shows a message,
    ''' closes the form and skips filling the list and setting the help text.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Collection
        colLayers = App.LayerLookup.GetLayerNames(App.ResourceLoader.GetString(16459))
        If colLayers Is Nothing Then
            Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If
        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count; the layer names
        ' added here are later passed back to GetLayerByName by their text.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next
        Me.MainPage.HelpText = App.ResourceLoader.GetString(215618)
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button, passing the window handle as a
    ''' 32-bit integer.
    ''' </summary>
    Private Sub PointsToPointsZMWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                Dim intHwnd As System.IntPtr
                intHwnd = Me.Handle
                App.HelpNative.ShowHelp(intHwnd.ToInt32, App.ResourceLoader.GetString(215577))
        End Select
    End Sub
    
    Private Sub PointsToPointsZMWizard_HelpClick() Handles MainWizard.HelpClick
        Dim intHwnd As System.IntPtr
        intHwnd = Me.Handle
        App.HelpNative.ShowHelp(intHwnd.ToInt32, App.ResourceLoader.GetString(215577))
    End Sub
    
    ''' <summary>
    ''' The wizard closes only when the user answers Yes; No leaves every choice in place.
    ''' </summary>
    Private Sub PointsToPointsZMWizard_CancelClick() Handles MainWizard.CancelClick
        Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203355), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, App.ResourceLoader.GetString(203440))
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    
    Private Sub PointsToPointsZMWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        
    End Sub
    
    Private Sub PointsToPointsZMWizard_FinishClick() Handles MainWizard.FinishClick
        Dim sHeader As String
        Dim m_pPLayer As IFeatureLayer
        Dim sResultClass As String
        Dim sLayerName As String
        Dim pDocument As IMxDocument
        Dim pMap As IMap
        Dim pFClass As IFeatureClass
        Dim pApp As IApplication

        pApp = CType(App.AppContext.MxApplication, IApplication)
        pDocument = CType(pApp.Document, IMxDocument)
        pMap = pDocument.FocusMap

        Try
            sHeader = Me.Text
            sLayerName = cmbLay.Text
            sResultClass = g_ResultFeatureClass.fullName
            
            ' check if output feature class name is valid
            If g_ResultFeatureClass.classReplace = True Then
                ' On an invalid name, clearing txtResult makes EnableDisableFinishButton turn
                ' Finish off, so the user must pick the output again before retrying.
                If App.AppContext.IsValidFeatureClassName(g_ResultFeatureClass.locationPath, g_ResultFeatureClass.baseName, g_ResultFeatureClass.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = App.ResourceLoader.GetString(203465) & g_ResultFeatureClass.fullName & App.ResourceLoader.GetString(203500)
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    EnableDisableFinishButton()
                    Exit Sub
                End If
            End If
            
            Dim srz As String = String.Empty
            Dim mm As String = String.Empty
            ' Both boxes checked passes the elevation field as srz and the measure field as mm.
            ' Only measure checked passes the measure field as mm and leaves srz empty. Neither
            ' checked leaves without building anything.
            If (Me.ElevationCheckBox.Checked = True And Me.MeasureCheckBox.Checked = True) Then
                srz = Me.ElevationComboBox.Text
                mm = Me.MeasureComboBox.Text
            ElseIf Me.ElevationCheckBox.Checked = True Then
                srz = Me.ElevationComboBox.Text
            ElseIf Me.MeasureCheckBox.Checked = True Then
                mm = Me.MeasureComboBox.Text
            Else
                Exit Sub
            End If
            Dim errorMessage As String = String.Empty
            
            Dim resultForm As New App.ResultLogoForm
            resultForm.Text = sHeader
            ' The status calls made here and below pass True while work is shown and False to
            ' clear the status; the Catch block also clears it with False.
            Dim userCancelled As Boolean = App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(155480), sHeader, True)
            Dim pFClass1 As IFeatureClass = Nothing
            ' The source is looked up again by the layer name shown in cmbLay, so it matches the
            ' layer whose fields filled the two field lists.
            m_pPLayer = App.LayerLookup.GetLayerByName(sLayerName)
            pFClass = m_pPLayer.FeatureClass
            ' Any field that was not chosen is passed as an empty string. For example, with only
            ' Measure checked and a field M1 selected, srz is empty and mm is M1.
            pFClass1 = App.FeatureClassBuilder2.CreatePointsFeatureClassZM(pFClass, sResultClass, srz, mm)
            
            ' A Nothing result selects the failure message, and the new class is added to the map
            ' only when creation returned one.
            If Not pFClass1 Is Nothing Then
                App.LayerLookup.AddLayerToMap(pFClass1, pMap)
                resultForm.ResultLabel.Text = App.ResourceLoader.GetString(137087)
                userCancelled = App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54127), sHeader, True)
                userCancelled = App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            Else
                If errorMessage = String.Empty Then
                    resultForm.ResultLabel.Text = App.ResourceLoader.GetString(203690)
                Else
                    resultForm.ResultLabel.Text = errorMessage
                End If
                userCancelled = App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54021), sHeader, True)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            End If
            ' The result form opens at the wizard's top-left corner with the same owner.
            ' ShowDialog blocks until it is dismissed, and only then is it disposed and the wizard
            ' closed.
            resultForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            resultForm.Left = Me.Left
            resultForm.Top = Me.Top
            resultForm.Owner = Me.Owner
            Dim fResult As System.Windows.Forms.DialogResult = resultForm.ShowDialog
            resultForm.Dispose()
            
            Me.Close()
            
            Me.Finalize()
            
        Catch ex As Exception
            ' Any exception from the lookup, the build or the map update ends here: the status is
            ' cleared and the exception's message is shown with the wizard's title. The wizard
            ' stays open.
            App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
       
    End Sub
    
    ''' <summary>
    ''' Reloading the field lists empties both field combo boxes, which resets their selections.
    ''' Finish is therefore re-evaluated, and a checked box must get a new field choice.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ResultPromptLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ElevationCheckBox.Visible = True
        MeasureCheckBox.Visible = True
        GetFields(Me.cmbLay.Text)
        EnableDisableFinishButton()
    End Sub
    
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        
        ' Without a chosen layer the output dialog is not opened and txtResult is left as it was.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(148))
            Exit Sub
        End If
        Dim sDialogTitle As String
        sDialogTitle = App.ResourceLoader.GetString(203880)
        ' When the dialog returns False, txtResult is cleared, which keeps Finish disabled until
        ' an output is chosen.
        If App.AppContext.GetDefaultResultFeatureClass(sDialogTitle, g_ResultFeatureClass, Me) = True Then
            txtResult.Text = g_ResultFeatureClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        EnableDisableFinishButton()
    End Sub
    
    ''' <summary>
    ''' Finish is enabled only when a layer is selected, an output name is present, at least one
    ''' check box is ticked, and each ticked box has a field selected. For example, Elevation ticked
    ''' with a field chosen and Measure unticked enables it, while also ticking Measure with no
    ''' field chosen disables it.
    ''' </summary>
    Private Sub EnableDisableFinishButton()
        If Me.cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.ElevationCheckBox.Checked = True Or Me.MeasureCheckBox.Checked = True Then
            If Me.ElevationCheckBox.Checked = True Then
                If Me.ElevationComboBox.SelectedIndex < 0 Then
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
            If Me.MeasureCheckBox.Checked = True Then
                If Me.MeasureComboBox.SelectedIndex < 0 Then
                    MainWizard.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        Else
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    
    ''' <summary>
    ''' The layer is looked up before the Try, so a failure there reaches the caller. An exception
    ''' while reading fields is swallowed, leaving the lists with whatever was added before it.
    ''' </summary>
    Private Sub GetFields(ByVal sLayer As String)
        Dim pFields As IFields
        Dim pField As IField = Nothing
        Dim i As Integer
        Dim m_pPLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        m_pPLayer = App.LayerLookup.GetLayerByName(sLayer)
        pFC = m_pPLayer.FeatureClass
        pFields = pFC.Fields
        Try
            Me.ElevationComboBox.Items.Clear()
            Me.MeasureComboBox.Items.Clear()
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                ' In esriFieldType the values below esriFieldTypeString are the numeric types
                ' SmallInteger, Integer, Single and Double. Both lists therefore get the same
                ' numeric field names, in the layer's field order.
                If pField.Type < esriFieldType.esriFieldTypeString Then
                    Me.ElevationComboBox.Items.Add(pField.Name)
                    Me.MeasureComboBox.Items.Add(pField.Name)
                End If
                
            Next
            
        Catch
        Finally
            ' pField holds only the last field read, so only that field object is released here,
            ' along with the layer, class and fields collection.
            App.NativeMethods.ReleaseComObject(m_pPLayer)
            App.NativeMethods.ReleaseComObject(pFC)
            App.NativeMethods.ReleaseComObject(pFields)
            App.NativeMethods.ReleaseComObject(pField)
        End Try
    End Sub
    
    ''' <summary>
    ''' Hiding the field list does not clear its selection. FinishClick reads the combo box text
    ''' only for boxes that are checked.
    ''' </summary>
    Private Sub ElevationCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElevationCheckBox.CheckedChanged
        If ElevationCheckBox.Checked Then
            ElevationLabel.Visible = True
            ElevationComboBox.Visible = True
        Else
            ElevationLabel.Visible = False
            ElevationComboBox.Visible = False
        End If
        EnableDisableFinishButton()
    End Sub
    
    ''' <summary>
    ''' Mirrors the elevation handler for the measure label and list, then rechecks whether Finish
    ''' can be enabled.
    ''' </summary>
    Private Sub MeasureCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MeasureCheckBox.CheckedChanged
        If MeasureCheckBox.Checked Then
            MeasureLabel.Visible = True
            MeasureComboBox.Visible = True
        Else
            MeasureLabel.Visible = False
            MeasureComboBox.Visible = False
        End If
        EnableDisableFinishButton()
    End Sub
    
    ''' <summary>
    ''' Picking a field can complete the choices and enable Finish.
    ''' </summary>
    Private Sub ElevationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElevationComboBox.SelectedIndexChanged
        EnableDisableFinishButton()
    End Sub
    
    ''' <summary>
    ''' Picking a measure field can likewise enable Finish.
    ''' </summary>
    Private Sub MeasureComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeasureComboBox.SelectedIndexChanged
        EnableDisableFinishButton()
    End Sub
End Class
End Namespace
