' A wizard form that lets the user pick a polygon layer from the current map, a key field and an
' output feature class, then builds a feature class of adjacent polygons and adds it to the focus
' map. The constructor fills the layer list, and choosing a layer refills the field list through
' UpdateField. Each selection change runs updateTB, which enables Finish only when a layer, an
' output and a field are all set. m_outputDataset is filled by the output dialog and read on
' Finish, which runs the input checks, calls one of two PolygonGeneralizer routines and shows the
' outcome in a ResultLogoForm.
Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Public Class GetAdjacentPolygonsWizard

    ''' <summary>
    ''' Set by the output-selection dialog in cmdResultShape_Click and read in Wizard1_FinishClick
    ''' for the output path and the replace flag; updateTB tracks it only through txtResult being
    ''' non-empty.
    ''' </summary>
    Private m_outputDataset As AppContext.DatasetNameInfo

    Public Sub New()
        ' Lets pending window messages be processed before the controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim pColl As Collection = New Collection
        pColl = LayerLookup.GetPolygonLayers(ResourceLoader.GetString(9171))

        ' A missing collection and an empty one get the same message, and the form is closed
        ' because there is no polygon layer to offer.
        If pColl Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        If pColl.Count = 0 Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        ' The VB Collection is 1-based, so the loop runs from 1 to Count and adds layers in
        ' collection order.
        For i = 1 To pColl.Count
            cmbLay.Items.Add(pColl(i))
        Next i

        WizardPage1.HelpText = ResourceLoader.GetString(284584)
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub frmGetAdjacentPolygons_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Is = Keys.F1
                HelpNative.ShowContextSensitiveHelp( _
                      Me.Handle.ToInt32, _
                      "ET_GeoWizard_Choice.htm")
        End Select
    End Sub

    Private Sub txtHelpWizard_HelpClick() Handles Wizard1.HelpClick
        HelpNative.ShowContextSensitiveHelp( _
              Me.Handle.ToInt32, _
              "ET_GeoWizard_Choice.htm")
    End Sub

    Private Sub txtHelpWizard_CancelClick() Handles Wizard1.CancelClick
        Dim result As MsgBoxResult
        result = MsgBox("Are you sure you want to cancel?", _
                   MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                   "Cancel Geo-Wizard")
        ' The wizard closes only on Yes; No leaves every choice as it was.
        If result = MsgBoxResult.Yes Then Me.Close()
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        ' The host's focus map is used only at the end, to receive the result layer.
        pApp = AppContext.MxApplication
        pDocument = pApp.Document
        pMap = pDocument.FocusMap

        Try

            ' make verification of input data
            '=================================
            Dim labelWz, pNameLayerInput, KeyField, pLayerOutput As String

            '
            ' get the path of the result feature class
            '
            labelWz = Me.Text
            ' The inputs are read from the controls at Finish time; updateTB has already ensured
            ' that all three are set.
            pNameLayerInput = cmbLay.Text
            KeyField = Me.cmbField.Text
            pLayerOutput = Me.m_outputDataset.fullName

            '
            ' if the replace option is checked then the fClassName with path
            '
            If Me.m_outputDataset.classReplace Then
                ' If the existing class cannot be removed, the wizard stays open, the message
                ' turns red and the output box is cleared, so updateTB disables Finish until
                ' another output is chosen.
                If Not (AppContext.ReplaceClassFC(m_outputDataset.locationPath, m_outputDataset.baseName, m_outputDataset.locationCategory)) Then
                    Wizard1.labDescription.Text = "The feature class with file name -> " + _
                        m_outputDataset.fullName + " cannot be deleted. Please try other name."
                    Wizard1.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Me.updateTB()
                    Exit Sub
                End If
            End If

            ' This checkbox decides which PolygonGeneralizer routine runs below.
            Dim pFlagIncludeSplit As Boolean = _chkNodes.Checked
            Dim pStrName As String = String.Empty

            Dim formStrReport As ResultLogoForm = New ResultLogoForm
            formStrReport.Text = labelWz

            Dim pResultFeatureClass As IFeatureClass = Nothing
            Dim pFLayer As IFeatureLayer = LayerLookup.getLayerByName(pNameLayerInput)
            Dim fc As IFeatureClass = pFLayer.FeatureClass

            ' On failure, existeFeatureClassInput leaves a message in pStrName. That message is
            ' shown in the report, placed 20 pixels up and left of the wizard, before the wizard
            ' closes. pStrName is also reused when no result is produced.
            If Not KeyTable.existeFeatureClassInput(fc, pStrName, Nothing) Then
                formStrReport.ResultLabel.Text = pStrName
                formStrReport.StartPosition = FormStartPosition.Manual
                formStrReport.Left = Me.Left - 20
                formStrReport.Top = Me.Top - 20
                formStrReport.Owner = Me.Owner
                formStrReport.ShowDialog()
                formStrReport.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            Call DialogHelper.ShowMessage(ResourceLoader.GetString(155480), labelWz, True)

            '
            'verify the number of Features in input data: must be greater than zero
            '
            If Not KeyTable.Object_Verifica(KeyTable.Layer_Count(100, fc.FeatureCount(Nothing))) Then
                Dim pRes As Boolean = NativeMethods.Verif_Valid_MemberTable(labelWz)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), labelWz, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                formStrReport.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            ' For example, checked calls Feature_GetAdjacentNodes and unchecked calls
            ' Feature_GetAdjacent. Both receive the same input class, output path and key field
            ' name.
            If pFlagIncludeSplit Then
                pResultFeatureClass = PolygonGeneralizer.Feature_GetAdjacentNodes(fc, pLayerOutput, KeyField)
            Else
                pResultFeatureClass = PolygonGeneralizer.Feature_GetAdjacent(fc, pLayerOutput, KeyField)
            End If

            ' Nothing means no result was built. The report then shows pStrName if the input check
            ' left text there, otherwise a generic failure line.
            If Not pResultFeatureClass Is Nothing Then
                '
                ' add the result data to map 
                '
                LayerLookup.createLayer(pResultFeatureClass, pMap)
                formStrReport.ResultLabel.Text = "The Adjascent Polygons has been obtained."
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), labelWz, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Else
                If pStrName = String.Empty Then
                    formStrReport.ResultLabel.Text = "There is some problem to create the Adjascent Polygons."
                Else
                    formStrReport.ResultLabel.Text = pStrName
                End If
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021), labelWz, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            End If

            ' Success and failure both end here: the report is shown modally at the wizard's
            ' position, owned by the wizard's owner, and then the wizard closes.
            formStrReport.StartPosition = FormStartPosition.Manual
            formStrReport.Left = Me.Left
            formStrReport.Top = Me.Top
            formStrReport.Owner = Me.Owner
            formStrReport.ShowDialog()
            formStrReport.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the output and field controls and refills the field list. Because
    ''' the field list is cleared, Finish stays disabled until a field is picked again.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        labS2.Visible = True
        cmbField.Visible = True
        UpdateField(cmbLay.Text)
        Me.updateTB()
    End Sub

    Private Sub cmbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        Me.updateTB()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim labelWz As String

        ' An output can be chosen only after a layer, so an output never exists without a layer.
        If (cmbLay.SelectedIndex < 0) Then
            MsgBox("You must set a valid layer.", , "Parameter")
            Exit Sub
        End If

        labelWz = "Select the Feature Class"

        ' When the dialog returns True, the chosen dataset's full name goes into txtResult.
        ' Otherwise txtResult is cleared, which disables Finish.
        If (AppContext.pGetSelectFileClasses(labelWz, m_outputDataset, Me)) Then
            Me.txtResult.Text = m_outputDataset.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        Me.updateTB()
    End Sub

    ''' <summary>
    ''' The checks run in order and the first one that fails disables Finish. For example, a layer
    ''' and an output chosen but no field gives False at the third check.
    ''' </summary>
    Private Sub updateTB()
        If (cmbLay.SelectedIndex < 0) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If (Me.txtResult.Text = String.Empty) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If (cmbField.SelectedIndex < 0) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Lists only fields of integer, small-integer, string or object-ID type, so a Double or Date
    ''' field is left out of the key choices.
    ''' </summary>
    Private Sub UpdateField(ByVal pNameLayerInput As String)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFields As IFields = Nothing
        Dim aField As IField = Nothing

        pFLayer = LayerLookup.getLayerByName(pNameLayerInput)
        Dim pFClass As IFeatureClass = pFLayer.FeatureClass
        pFields = pFClass.Fields
        Try
            Me.cmbField.Items.Clear()
            Dim i As Integer
            ' IFields indexes from 0, so the loop runs to FieldCount - 1.
            For i = 0 To pFields.FieldCount - 1
                aField = pFields.Field(i)
                If aField.Type = esriFieldType.esriFieldTypeInteger Or aField.Type = _
                    esriFieldType.esriFieldTypeSmallInteger Or aField.Type = _
                        esriFieldType.esriFieldTypeString Or aField.Type = _
                         esriFieldType.esriFieldTypeOID Then
                    Me.cmbField.Items.Add(aField.Name)
                End If
            Next i

        Catch

        Finally
            ' The COM references are released in Finally even if the loop fails, and the list then
            ' keeps whatever fields were added before the error.
            NativeMethods.ReleaseObject(pFLayer)
            NativeMethods.ReleaseObject(pFClass)
            NativeMethods.ReleaseObject(pFields)
            NativeMethods.ReleaseObject(aField)
        End Try

        Exit Sub
    End Sub

End Class
End Namespace
