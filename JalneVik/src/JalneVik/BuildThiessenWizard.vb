' Builds Thiessen polygons from a layer of the ArcMap focus map and adds the result to the map.
' The constructor fills the layer combo. Picking a layer shows the output controls and the map
' units, and the output button stores the chosen destination in m_inspectFC, which Finish later
' reads. Next is enabled by WizardPage1_Results_Check and Finish by EnableFinishPage2, and control
' events re-run both. Finish validates the input, calls App.AppPaths.Thiessenpolygon, shows the
' outcome in a result form and then closes the wizard.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace JalneVik
Public Class BuildThiessenWizard

    ''' <summary>
    ''' Holds the output destination picked through GetOutputShape. Finish uses fullName as the new
    ''' class name, and classReplace, locationPath, baseName and locationCategory for the
    ''' existing-name check, so it must be filled before Finish runs.
    ''' </summary>
    Private m_inspectFC As App.AppContext.DatasetNameInfo
    Private m_resultFC As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents() 'Useful to display stanby form and (lengthy code execution if any) here!

        ' required for Windows Form Designer support
        Call InitializeComponent()

        'The gui initialize code and other initialization code (such as reading combobox values from registry) should be placed inside this Sub()
        Dim i As Integer
        Dim layerList As Collection = New Collection()
        Dim layerFilter As String = App.ResourceLoader.GetString(111004)
        layerList = App.LayerLookup.GetLayerList(layerFilter)

        ' A Nothing list and an empty list get the same message, and both close the wizard before
        ' the combo and help text are set up.
        If layerList Is Nothing Then
            MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If

        If layerList.Count = 0 Then
            Dim noLayersAnswer As MsgBoxResult = MsgBox(App.ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, App.ResourceLoader.GetString(203980))
            Close()
            Exit Sub
        End If

        'fill the input layer combo box
        For i = 1 To layerList.Count
            ' The Collection is 1-based, so with three layers the loop adds items 1, 2 and 3 in
            ' the order GetLayerList returned them.
            cmbLay.Items.Add(layerList(i))
        Next

        LayerPage.HelpText = App.ResourceLoader.GetString(13970)
        OptionsPage.HelpText = LayerPage.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, "ThiesenPoly.html")
        End If
    End Sub

    Private Sub Help_Renamed() Handles MainWizard.HelpClick
        Call App.HelpNative.ShowHelp(Me.Handle.ToInt32, "ThiesenPoly.html")
    End Sub

    ''' <summary>
    ''' The form closes only after a Yes answer; any other answer leaves the wizard and its
    ''' selections as they are.
    ''' </summary>
    Private Sub Cancel_Renamed() Handles MainWizard.CancelClick

        'ask user if they really want to quit 
        Dim Answer As MsgBoxResult
        Answer = MsgBox("Quit Build Thiessen Polygons?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Quit")
        If Answer <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        'close the form
        Me.Close()
    End Sub

    ''' <summary>
    ''' Finish is re-evaluated only when the move event reports OptionsPage.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If Not Page Is OptionsPage Then
            Exit Sub
        End If
        EnableFinishPage2()
    End Sub

    ''' <summary>
    ''' Runs the whole job in one pass and closes the wizard when done. An exception, including
    ''' tolerance text that does not parse as a number, is shown in a message box with the form
    ''' caption, and the wizard stays open.
    ''' </summary>
    Private Sub Finish() Handles MainWizard.FinishClick
        Dim arcApp As ESRI.ArcGIS.Framework.IApplication = App.AppContext.MxApplication
        Dim pmxdoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = arcApp.Document
        Dim map As ESRI.ArcGIS.Carto.IMap = pmxdoc.FocusMap

        Dim formCaption As String = Me.Text

        Dim inLayerName As String 'combo box value
        Dim inPolyLayer As ESRI.ArcGIS.Carto.IFeatureLayer 'combo box value
        Dim inputPoly As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim thiessenFCName As String
        Dim thiessenResultFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bufferDistance As Double

        Dim copyAtt As Boolean
        Dim bufferOption As Boolean

        Try

            inLayerName = cmbLay.Text
            ' The input layer is found again by its combo text, not by index.
            inPolyLayer = App.LayerLookup.getLayerByName(inLayerName)
            inputPoly = inPolyLayer.FeatureClass

            thiessenFCName = m_inspectFC.fullName

            ' When the output is flagged for replacement and HasOutputName returns False, the
            ' description turns red and the result text is cleared. Finish then returns with the
            ' wizard still open.
            If m_inspectFC.classReplace Then
                If Not App.AppContext.HasOutputName(m_inspectFC.locationPath, m_inspectFC.baseName, m_inspectFC.locationCategory) Then
                    Me.MainWizard.labDescription.Text = "Output shapefile/fc " & m_inspectFC.fullName & " already exists! Rename Shapefile or search for value."
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            bufferOption = BufferCheck.Checked

            If BufferCheck.Checked = True Then

                'buffer the output layer by the defined distance
                bufferDistance = Convert.ToDouble(ToleranceBox.Text)

            Else
                'assign zero values to variables so they can be passed to the thiessenpolygon subroutine
                bufferDistance = 0

            End If


            'set flag on whether to carry over attributes from input to output feature class
            copyAtt = AttributesCheck.Checked

            'create and initiate progress dialog
            Dim oFrm As New App.ResultLogoForm
            oFrm.Text = formCaption

            'category check
            Dim sDataType As String = String.Empty
            ' When the workspace check fails, the text in sDataType becomes the result message.
            ' The result form then opens 20 pixels above and left of the wizard, and the wizard
            ' closes without building anything.
            If Not App.KeyTable.IsValidEditWorkspace(inputPoly, sDataType, Nothing) Then
                oFrm.ResultLabel.Text = sDataType
                oFrm.StartPosition = FormStartPosition.Manual
                oFrm.Left = Me.Left - 20
                oFrm.Top = Me.Top - 20
                oFrm.Owner = Me.Owner

                oFrm.ShowDialog()
                oFrm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Dim caller As String = "pmxdoc.FocusMap.SelectByShape"
            Dim sendMsg As Boolean = True
            Dim isValid As Boolean = App.DialogHelper.ValidateWriteAccess(caller, formCaption, sendMsg)

            ' The input's full feature count is checked against the limit before any output is
            ' created, because Nothing is passed as the filter. Over the limit, a message is shown
            ' and the wizard closes without building polygons.
            If Not App.KeyTable.IsWithinLimit(App.KeyTable.EvaluateLimit(100, inputPoly.FeatureCount(Nothing))) Then
                Dim limitShown As Boolean = App.NativeMethods.ShowLimitMessage(formCaption)
                caller = "pmxdoc.FocusMap.ClearSelection"
                sendMsg = True
                isValid = App.DialogHelper.ValidateWriteAccess(caller, formCaption, sendMsg)
                App.DialogHelper.ValidateWriteAccess(App.ResourceLoader.GetString(54036), "", False)

                oFrm.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' The distance is 0 when buffering is off, and copyAtt decides whether input
            ' attributes are carried over. If no class comes back, a non-empty sDataType is the
            ' text shown below.
            thiessenResultFC = App.AppPaths.Thiessenpolygon(inputPoly, thiessenFCName, bufferDistance, copyAtt, sDataType)

            Dim noCaption As String
            ' A non-Nothing result counts as success, and the new class is added to the focus map
            ' as a group layer. For a Nothing result, the generic error text appears only while
            ' sDataType is empty.
            If Not thiessenResultFC Is Nothing Then
                App.LayerLookup.AddFCtoMapAsGroupLayer(thiessenResultFC, map)

                oFrm.ResultLabel.Text = "Complete"

                caller = "pmxdoc.FocusMap.ClearSelection"
                sendMsg = True
                isValid = App.DialogHelper.ValidateWriteAccess(caller, formCaption, sendMsg)

                caller = App.ResourceLoader.GetString(54036)
                noCaption = ""
                sendMsg = False
                isValid = App.DialogHelper.ValidateWriteAccess(caller, noCaption, sendMsg)
            Else

                If sDataType = String.Empty Then
                    oFrm.ResultLabel.Text = "Error encountered in generating Thiessen Polygons. Check input values."
                Else
                    oFrm.ResultLabel.Text = sDataType
                End If

                caller = App.ResourceLoader.GetString(54021)
                sendMsg = True
                App.DialogHelper.ValidateWriteAccess(caller, formCaption, sendMsg)

                caller = App.ResourceLoader.GetString(54036)
                noCaption = ""
                sendMsg = False
                isValid = App.DialogHelper.ValidateWriteAccess(caller, noCaption, sendMsg)

            End If

            ' The final result form sits exactly over the wizard and is shown modally. The wizard
            ' closes only after that form is dismissed.
            oFrm.StartPosition = FormStartPosition.Manual
            oFrm.Left = Me.Left
            oFrm.Top = Me.Top
            oFrm.Owner = Me.Owner

            Dim showDialogResult2 As DialogResult
            showDialogResult2 = oFrm.ShowDialog()
            oFrm.Dispose()

            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, formCaption)

        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try


    End Sub

    ''' <summary>
    ''' Picking an input layer reveals the output controls. It also sets the units label beside the
    ''' tolerance box from that layer's spatial reference.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged


        'update wizard text on INPUT LAYER select
        labS1.Visible = True

        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference2

        'return feature class from the layer in the map
        With Me.cmbLay
            pLayer = App.LayerLookup.getLayerByName(.Text)
        End With
        pFClass = pLayer.FeatureClass
        ' Assigning the feature class to an IGeoDataset variable gives access to its spatial
        ' reference.
        pDataset = pFClass
        pSpatialReference = pDataset.SpatialReference


        UnitsLabel.Text = App.NativeMethods.MapUnitsAbbreviation(pSpatialReference)


        ' Enable next if all controls have a value
        WizardPage1_Results_Check()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim cFormCaption As String

        ' The output dialog is not opened until an input layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim Response As MsgBoxResult
            Response = MsgBox("Select a layer before choosing a Thiessen Result Feature Class.", MsgBoxStyle.OkOnly, "Oops.")

            Exit Sub
        End If

        cFormCaption = "Select Result Feature Class"


        'get the output feature class
        If App.AppContext.GetOutputShape(cFormCaption, m_inspectFC, Me) Then
            txtResult.Text = m_inspectFC.fullName
        Else
            txtResult.Text = String.Empty
        End If

        ' Enable next if all controls have a value
        WizardPage1_Results_Check()

    End Sub

    ''' <summary>
    ''' Next on the first page needs both a selected layer and non-empty output text. Each check
    ''' exits early, so the first missing value leaves Next disabled.
    ''' </summary>
    Private Sub WizardPage1_Results_Check()
        Dim msg As String
        msg = String.Empty

        'check input layer text not empty
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        'check result text not empty
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        'enable the next page
        Me.MainWizard.CurrentPage.NextEnabled = True


    End Sub

    ''' <summary>
    ''' NumbersOnly's result becomes Handled, so a True return drops the typed character.
    ''' </summary>
    Private Sub ToleranceBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceBox.KeyPress
        Dim senderBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        eventArgs.Handled = App.NativeMethods.NumbersOnly(senderBox, KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish needs a selected layer and non-empty tolerance text. The tolerance text is required
    ''' whatever BufferCheck says, even while the box is hidden.
    ''' </summary>
    Private Sub EnableFinishPage2()
        'enable the finish button

        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If ToleranceBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True


    End Sub

    ''' <summary>
    ''' Each edit to the tolerance re-evaluates Finish, so emptying the box disables Finish at once.
    ''' </summary>
    Private Sub ToleranceBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceBox.TextChanged
        ' Enable finish if all controls have a value
        EnableFinishPage2()
    End Sub

    Private Sub ToleranceBox_KeyPress_Renamed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim senderBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        eventArgs.Handled = App.NativeMethods.NumbersOnly(senderBox, KeyChar, False)
    End Sub

    ''' <summary>
    ''' Checking the box shows the distance label, units and tolerance box. Unchecking hides them
    ''' and re-evaluates Finish, and the tolerance text is kept while hidden.
    ''' </summary>
    Private Sub BufferCheck_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BufferCheck.CheckedChanged
        If BufferCheck.Checked Then
            Me.labBuffer.Visible = True
            Me.UnitsLabel.Visible = True
            Me.ToleranceBox.Visible = True
        Else
            Me.labBuffer.Visible = False
            Me.UnitsLabel.Visible = False
            Me.ToleranceBox.Visible = False

            'ensure that if wizard page is not enabled it cannot be accepted
            EnableFinishPage2()
        End If

    End Sub
End Class
End Namespace
