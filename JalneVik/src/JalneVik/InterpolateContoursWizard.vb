' Runs a Windows Forms wizard that takes an input feature layer, an output feature class, a base
' value and an interval, then interpolates contours and adds the result to the focus map. The
' constructor fills the layer list, and the page handlers turn Next and Finish on or off as the
' inputs become valid. The one piece of shared state is outputClass. cmdResultShape_Click sets it,
' and FinishClick reads it for the output name, the replace flag and the location of any class to
' delete. FinishClick opens the message log, runs the checks and the interpolation, closes the
' log, shows a ResultLogoForm and then closes the wizard.
Option Strict Off
Option Explicit On 

Imports App

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class InterpolateContoursWizard

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Next stays disabled until txtResult holds a name, and txtResult only gets one when
    ''' SelectOutputClass succeeds, so FinishClick can normally rely on this being set.
    ''' </summary>
    Private outputClass As AppContext.DatasetNameInfo
    Private passedValue2 As AppContext.DatasetNameInfo

    Public Sub New()
        ' Handles pending window messages before the designer builds the controls.
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim i As Integer
        Dim LayerList As Collection = New Collection
        ' The Collection made on the line above is replaced by the lookup result. A Nothing or
        ' empty result closes the form from inside the constructor, which leaves cmbLay empty.
        LayerList = LayerLookup.GetLayerNames("")
        If LayerList Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
            Exit Sub
        End If
        If LayerList.Count = 0 Then
            Dim Result As MsgBoxResult = MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
            Exit Sub
        End If

        'Fill the input layer list.
        For i = 1 To LayerList.Count
            ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
            cmbLay.Items.Add(LayerList(i))
        Next

        ResultPage.HelpText = ""
        ' Both pages share the same help text.
        IntervalPage.HelpText = ResultPage.HelpText
    End Sub

#Region "Form Events"
    Private Sub InterpolateContoursWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode

            Case Windows.Forms.Keys.F1
                ' F1 and the wizard's Help button open the same help topic id.
                HelpNative.ShowHelp(Me.Handle.ToInt32, "b0f937e3-f790-4a6a-ba91-95757b3b7247")

        End Select

    End Sub

    Private Sub InterpolateContoursWizard_HelpClick() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32, "b0f937e3-f790-4a6a-ba91-95757b3b7247")
    End Sub

    Private Sub InterpolateContoursWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Result As MsgBoxResult
        Result = MsgBox("Stop running the Interpolate contours Layer Wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Close")
        ' Only Yes closes the wizard; No leaves every entry as it was.
        If Result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub InterpolateContoursWizard_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext


        ' Otherwise the Finish state is only recomputed when the base or interval text changes, so
        ' this call evaluates it once when the event reports IntervalPage.
        If Page Is IntervalPage Then
            'Set the button just one time.
            SetMyFinishButtonStatus()
            Exit Sub
        End If

    End Sub
    Private Sub InterpolateContoursWizard_FinishClick() Handles MainWizard.FinishClick

        Dim MyApplication As IApplication = AppContext.MxApplication
        Dim MyMxDoc As IMxDocument = MyApplication.Document
        ' pMap is the map that receives the new layer when interpolation succeeds.
        Dim pMap As IMap = MyMxDoc.FocusMap

        Try

            Dim msgHeading As String = Me.Text
            'Input shape.
            Dim lname0 As String = cmbLay.Text
            'Output shape.
            Dim lname1 As String = outputClass.fullName

            'Feature class replacement.
            If outputClass.classReplace = True Then
                ' Only reached when classReplace is set. A False result stops Finish with the
                ' wizard still open so another name can be picked.
                If Not AppContext.DeleteExistingClass(outputClass.locationPath, outputClass.baseName, outputClass.locationCategory) Then
                    MainWizard.labDescription.Text = "Copying " & outputClass.fullName & " will overwrite an existing feature class." & _
                    " Specify a new feature class."
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim Z1 As Double = Convert.ToDouble(BaseTextBox.Text)
            Dim CI As Double = Convert.ToDouble(IntervalTextBox.Text)
            Dim chkZinFeet As Boolean = ZCheckBox.Checked

            Dim OutPut As String = String.Empty

            'Result window.
            Dim pResultWindow As New ResultLogoForm

            ' we give a meaningful title to the Message Window based on calling function
            pResultWindow.Text = msgHeading
            Dim outputPolyline As IFeatureClass = Nothing


            ' The layer is found by its display name, and its FeatureClass is used without a
            ' Nothing check, so a missing layer raises an exception into the Catch.
            Dim pLyrOtherTemp0 As IFeatureLayer = LayerLookup.GrabLayer(lname0)
            Dim pFeatureClassReal0 As IFeatureClass = pLyrOtherTemp0.FeatureClass

            ' On a False result, OutPut is shown in the result dialog, placed 20 pixels up and
            ' left of the wizard. The wizard then closes without opening the message log.
            If Not KeyTable.ew(pFeatureClassReal0, OutPut, Nothing) Then
                pResultWindow.ResultLabel.Text = OutPut
                pResultWindow.StartPosition = FormStartPosition.Manual
                pResultWindow.Left = Me.Left - 20
                pResultWindow.Top = Me.Top - 20
                pResultWindow.Owner = Me.Owner
                ' and the result dialog appears on top of the main function wizard.
                Dim result As System.Windows.Forms.DialogResult = pResultWindow.ShowDialog()
                pResultWindow.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'Tell the user to start the process and write into Output window.
            Dim outtext As String = "Interpolate contours layer started at "
            ' Passing True starts writing the log. Each later path ends it with an empty-text call
            ' that passes False, and the Catch sends that closing call too.
            DialogHelper.ShowMessage(outtext, msgHeading, True)

            'Warning Users of Long Calculating Time.
            If Not KeyTable.gc(KeyTable.fc(100, pFeatureClassReal0.FeatureCount(Nothing))) Then
                Dim tmpIsCancel As Boolean = NativeMethods.ht(msgHeading)
                outtext = "Operation Completed Successfully"
                Dim tmpIsWriteRTF As Boolean = True
                Dim tmpWriteRTF As Boolean = DialogHelper.ShowMessage(outtext, msgHeading, tmpIsWriteRTF)
                DialogHelper.ShowMessage("", "", False)
                pResultWindow.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            'Interpolate the contours.
            outputPolyline = Interpolator.InterpolateContours(pFeatureClassReal0, lname1, Z1, CI, chkZinFeet)
            If Not outputPolyline Is Nothing Then
                'Add the result into the map.
                LayerLookup.AddFeatureClassToMap(outputPolyline, pMap)
                pResultWindow.ResultLabel.Text = "Processed successfully."

                'Ouput information into ResultWindow.
                outtext = "Operation Completed Successfully"
                Dim tmpIsWriteRTF As Boolean = True
                Dim tmpWriteRTF As Boolean = DialogHelper.ShowMessage(outtext, msgHeading, tmpIsWriteRTF)
                outtext = ""
                Dim tmpHeading As String = ""
                tmpIsWriteRTF = False
                'Finish writing RTF.
                DialogHelper.ShowMessage(outtext, tmpHeading, tmpIsWriteRTF)
            Else
                ' Uses the text left in OutPut by the earlier check when there is any, and
                ' otherwise a fixed message.
                If OutPut = String.Empty Then
                    pResultWindow.ResultLabel.Text = "no feature added"
                Else
                    pResultWindow.ResultLabel.Text = OutPut
                End If
                ' Both branches write the same completion line and end the log the same way,
                ' whatever the result label says.
                outtext = "Operation Completed Successfully"
                Dim tmpIsWriteRTF As Boolean = True
                DialogHelper.ShowMessage(outtext, msgHeading, tmpIsWriteRTF)
                outtext = ""
                Dim tmpHeading As String = ""
                tmpIsWriteRTF = False
                'Finish writing RTF.
                Dim tmpWriteRTF1 As Boolean = DialogHelper.ShowMessage(outtext, tmpHeading, tmpIsWriteRTF)
            End If

            'Show ResultWindow and set user focus to main form.
            pResultWindow.StartPosition = FormStartPosition.Manual
            ' Here the dialog sits exactly on the wizard, unlike the 20-pixel offset on the
            ' early-exit path.
            pResultWindow.Left = Me.Left
            pResultWindow.Top = Me.Top
            pResultWindow.Owner = Me.Owner
            ' and the result dialog appears on top of the main function wizard.
            Dim result1 As System.Windows.Forms.DialogResult = pResultWindow.ShowDialog()
            pResultWindow.Dispose()

            Me.Close()
            Me.Finalize()
        Catch ex As Exception
            ' Closes the log even when the failure happened before it was opened, for example a
            ' bad base value. The wizard stays open afterwards so the entries can be corrected.
            DialogHelper.ShowMessage("", "", False)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub
#End Region

#Region "Wizard Page 0 Events"
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        ' Choosing a layer shows the output controls and sets both unit labels from the layer's
        ' spatial reference, cast to ISpatialReference2.
        Dim pLyrOtherTemp As IFeatureLayer = LayerLookup.GrabLayer(cmbLay.Text)
        Dim pFeatureClassReal As IFeatureClass = pLyrOtherTemp.FeatureClass
        Dim PGeoDataSet As IGeoDataset = CType(pFeatureClassReal, IGeoDataset)
        Dim pSpatialRef As ISpatialReference2 = CType(PGeoDataSet.SpatialReference, ISpatialReference2)
        UnitsLabel.Text = NativeMethods.GetUnits(pSpatialRef)
        Units2Label.Text = NativeMethods.GetUnits(pSpatialRef)
        SetMyNextButtonStatus()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be picked after an input layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Please Select Input Shape Layer!", MsgBoxStyle.OkOnly, "Input Shape")
            Return
        End If

        If AppContext.SelectOutputClass("Output Line File", Me.outputClass, Me) Then
            Me.txtResult.Text = outputClass.fullName
        Else
            ' A failed or cancelled selection clears the name, so SetMyNextButtonStatus disables
            ' Next again.
            Me.txtResult.Text = String.Empty
        End If
        SetMyNextButtonStatus()

    End Sub

    ''' <summary>
    ''' Next is enabled only when both a layer and an output name are present. The setting applies
    ''' to whichever page is current.
    ''' </summary>
    Private Sub SetMyNextButtonStatus()
        'Check the input layer is not blank.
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
#End Region

#Region "Wizard Page 2 Events"
    Private Sub SetMyFinishButtonStatus()
        'Check the input layer is not blank.
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Or evaluates both sides, which is harmless here because both are plain string
        ' comparisons.
        If BaseTextBox.Text = String.Empty Or IntervalTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim dValue As Double
        If Not Double.TryParse(IntervalTextBox.Text, dValue) Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' The interval must parse and must not be zero. "0" or "0.0" disables Finish, while "-5"
        ' or "2.5" enables it.
        If dValue = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub BaseTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BaseTextBox.TextChanged
        SetMyFinishButtonStatus()

    End Sub

    Private Sub IntervalTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IntervalTextBox.TextChanged
        SetMyFinishButtonStatus()
    End Sub

    Private Sub BaseTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BaseTextBox.KeyPress
        Dim eventTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        ' FilterNumericKey's return value decides whether the key is swallowed. The base box
        ' passes True as the third argument and the interval box passes False; that flag is the
        ' only difference between the two handlers.
        eventArgs.Handled = NativeMethods.FilterNumericKey(eventTextBox, KeyChar, True)

    End Sub

    Private Sub IntervalTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IntervalTextBox.KeyPress
        Dim eventTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        eventArgs.Handled = NativeMethods.FilterNumericKey(eventTextBox, KeyChar, False)

    End Sub
#End Region

End Class
End Namespace
