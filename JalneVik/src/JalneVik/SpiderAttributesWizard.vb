' Runs a wizard that collects an origins layer, a destinations layer, a link field for each, a
' tolerance, connection options and an output class, then passes them to
' BufferBuilder.SpiderAttributes and adds the returned feature class to the focus map. The
' constructor fills the origins list, and each later choice fills the next controls and calls
' UpdNext, which enables Next only once every required choice is made. Reaching the second page
' enables Finish. theResultOutputClass is filled by the output browse button and read again at
' Finish, so the browse must happen before the run.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
Imports App
Namespace JalneVik
Public Class SpiderAttributesWizard
    ''' <summary>
    ''' Filled by AppContext.Classes_DataFrame in cmdResultShape_Click; Finish reads its fullName,
    ''' classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Dim theResultOutputClass As AppContext.DatasetNameInfo
    ''' <summary>
    ''' Lists the candidate origin layers; with none to offer, it shows an error and closes before
    ''' any page is used.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' Pending window messages are pumped before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()
        Me.InitializeComponent()

        Dim listOfLayers As New Collection
        listOfLayers = LayerLookup.ExtractStringFromEntireLayerList(stCostPts)

        ' A Nothing result and an empty collection are handled the same way.
        If listOfLayers Is Nothing Then
            Dim the_Message As MsgBoxResult
            the_Message = MsgBox(stMsgCaptionError, MsgBoxStyle.OkOnly, stErrorConstant)
            Me.Close()
            Exit Sub
        End If
        If listOfLayers.Count = 0 Then
            Dim the_Message As MsgBoxResult
            the_Message = MsgBox(stMsgCaptionError, MsgBoxStyle.OkOnly, stErrorConstant)
            Me.Close()
            Exit Sub
        End If
        Dim m As Integer
        ' Collection items are 1-based, so the loop runs from 1 to Count.
        For m = 1 To listOfLayers.Count
            Me.cmbLay.Items.Add(listOfLayers.Item(m))
        Next
        FirstPage.HelpText = stWizPage1
        ' Both pages share the first page's help text.
        SecondPage.HelpText = FirstPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub SpiderAttributesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpNative.ShowHelp(Me.Handle.ToInt32(), stShowHelp)
        End Select
    End Sub
    Private Sub DisplayHelp() Handles MainWizard.HelpClick
        HelpNative.ShowHelp(Me.Handle.ToInt32(), stShowHelp)
    End Sub
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim cancelMsg As MsgBoxResult
        ' Only a Yes answer closes the wizard; No leaves every choice in place.
        cancelMsg = MsgBox(stDoYouWantToCancel, MsgBoxStyle.Question + MsgBoxStyle.YesNo, stStop)
        If cancelMsg = MsgBoxResult.Yes Then Me.Close()
    End Sub
    ''' <summary>
    ''' Leaving the second page by Next enables Finish, the same as SecondPageReached.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If currentPage Is SecondPage Then
            Me.WizardPage2Is()
        End If

    End Sub
    ''' <summary>
    ''' Reads every choice, checks the output target and the inputs, runs the build, reports through
    ''' a ResultLogoForm and closes the wizard on every completed path. Only the Catch leaves it
    ''' open.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApplication As IApplication = CType(AppContext.MxApplication, IApplication)
        Dim myCurrentMap As IMap
        Dim pMxDocument As IMxDocument = CType(pApplication.Document, IMxDocument)
        myCurrentMap = pMxDocument.FocusMap
        Try
            Dim theWizTitle As String = Me.Text()
            Dim originsFClassLayerName As String = cmbLay.Text
            Dim destinationsFClassLayerName As String = cmbLay1.Text
            Dim centersLinkFieldName As String = cmbCentersLink.Text
            Dim destinationsLinkFieldName As String = cmbDestLink.Text
            Dim toleranceDistance As Double
            ' Text that is not numeric falls back to zero, so "abc" gives 0 and "2.5" gives 2.5.
            If (IsNumeric(ToleranceTextBox.Text)) Then
                toleranceDistance = Convert.ToDouble(ToleranceTextBox.Text)
            Else
                toleranceDistance = 0
            End If
            Dim derivedLayerName As String = theResultOutputClass.fullName
            ' When the chosen output replaces a class, that class must already exist. Otherwise
            ' the message is shown in red, the output text is cleared and the wizard stays open
            ' for a new choice.
            If (theResultOutputClass.classReplace) Then
                Dim locationExists As Boolean = AppContext.ClassExists(theResultOutputClass.locationPath, theResultOutputClass.baseName, theResultOutputClass.locationCategory)
                If locationExists = False Then
                    MainWizard.labDescription.Text = stIsNotaValidClassName & theResultOutputClass.fullName & stDoesNotExist
                    MainWizard.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            Dim useMiddle As Boolean = MiddleOption.Checked
            Dim closestOnly As Boolean = ClosestCheckBox.Checked
            ' mB collects any message text written by ValidateCompatString and is reused after the
            ' build to choose which error to show.
            Dim mB As String = String.Empty
            Dim aStat As New ResultLogoForm
            aStat.Text = theWizTitle
            Dim outputLinesFeatureClass As IFeatureClass = Nothing
            ' Layers are found again by their displayed names, so the combo texts must still match
            ' layers in the map.
            Dim mPFeatureLayer As IFeatureLayer = LayerLookup.ReturnLayerForName(originsFClassLayerName)
            Dim originsFeatureClass As IFeatureClass = mPFeatureLayer.FeatureClass
            Dim mPFeatureLayer1 As IFeatureLayer = LayerLookup.ReturnLayerForName(destinationsFClassLayerName)
            Dim destinationsFeatureClass As IFeatureClass = mPFeatureLayer1.FeatureClass
            ' When the two classes fail the compatibility check, the message in mB is shown in the
            ' result form, set 20 pixels up and left of the wizard, and nothing is built.
            If KeyTable.ValidateCompatString(originsFeatureClass, mB, destinationsFeatureClass) = False Then
                aStat.ResultLabel.Text = mB
                aStat.StartPosition = FormStartPosition.Manual
                aStat.Left = Me.Left - 20
                aStat.Top = Me.Top - 20
                aStat.Owner = Me.Owner
                Dim theResult As DialogResult = aStat.ShowDialog
                aStat.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            ' From here on, every exit path, including the Catch, makes a matching StdStatus call
            ' with False.
            DialogHelper.StdStatus("RUNNING", theWizTitle, True)
            ' Each layer's FeatureCount goes through LimitCount with 100, and failing
            ' IsWithinLimit for either layer stops the run before any output is made.
            If Not KeyTable.IsWithinLimit(KeyTable.LimitCount(100, originsFeatureClass.FeatureCount(Nothing))) Or Not KeyTable.IsWithinLimit(KeyTable.LimitCount(100, destinationsFeatureClass.FeatureCount(Nothing))) Then
                Dim limitShown As Boolean = NativeMethods.ShowLimitMessage(theWizTitle)
                Const statusMessage As String = "THERE ARE FEATURES WITH NULL SHAPES"
                DialogHelper.StdStatus(statusMessage, theWizTitle, True)
                DialogHelper.StdStatus("RUNNING", "", False)
                aStat.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If
            outputLinesFeatureClass = BufferBuilder.SpiderAttributes(originsFeatureClass, centersLinkFieldName, destinationsFeatureClass, destinationsLinkFieldName, derivedLayerName, closestOnly, useMiddle, toleranceDistance)
            ' There are three outcomes: a returned class is added to the map and reported as OK.
            ' Nothing with an empty mB gives the generic error, and Nothing with text in mB shows
            ' that text.
            If outputLinesFeatureClass IsNot Nothing Then

                LayerLookup.AddLayerToMap(outputLinesFeatureClass, myCurrentMap)

                aStat.ResultLabel.Text = stMsgOK
                Const statusMessage As String = "THE SHAPEFILE WAS CREATED"
                DialogHelper.StdStatus(statusMessage, theWizTitle, True)
                DialogHelper.StdStatus("RUNNING", "", False)
            ElseIf mB = String.Empty Then
                aStat.ResultLabel.Text = stMsgError
                DialogHelper.StdStatus(stMsgError, theWizTitle, True)
                DialogHelper.StdStatus("RUNNING", "", False)
            Else
                aStat.ResultLabel.Text = mB
                DialogHelper.StdStatus(stMsgError, theWizTitle, True)
                DialogHelper.StdStatus("RUNNING", "", False)
            End If
            ' Unlike the compatibility failure, the result form opens exactly at the wizard's
            ' position.
            aStat.StartPosition = FormStartPosition.Manual
            aStat.Left = Me.Left
            aStat.Top = Me.Top
            aStat.Owner = Me.Owner
            Dim theResult2 As DialogResult = aStat.ShowDialog
            aStat.Dispose()
            Me.Close()
            Me.Finalize()
            Exit Sub
        Catch ex As Exception
            ' An exception clears the running status and reports the message, but leaves the
            ' wizard open.
            DialogHelper.StdStatus("RUNNING", "", False)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try
    End Sub

    ''' <summary>
    ''' Choosing an origins layer refills its link fields and rebuilds the destination list. It also
    ''' shows the layer's spatial reference name as the units and reveals the next controls.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'find the areas layer and get its coordinate system

        Dim lPFeatureLayer As IFeatureLayer = LayerLookup.ReturnLayerForName(cmbLay.Text)
        Dim lPFeatureClass As IFeatureClass = lPFeatureLayer.FeatureClass
        Dim lPGeoDataset As IGeoDataset = CType(lPFeatureClass, IGeoDataset)
        Dim areasLayerSpRef As ISpatialReference = lPGeoDataset.SpatialReference
        Dim originsLayerSpatialRefName As String = NativeMethods.SpatialReferenceName(areasLayerSpRef)

        Dim lPFSel As IFeatureSelection = CType(lPFeatureLayer, IFeatureSelection)
        Me.GetFieldsList(cmbLay.Text, True)

        Dim layList As New Collection
        ' The destination list and its text are reset so a destination chosen for an earlier
        ' origin does not remain.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty
        layList = LayerLookup.ExtractStringFromEntireLayerList(stMsgLayers)
        Dim im As Integer
        For im = 1 To layList.Count
            ' Names are compared as text, so the chosen origins layer is never offered as a
            ' destination.
            If cmbLay.Text <> CType(layList.Item(im), String) Then
                cmbLay1.Items.Add(layList.Item(im))
            End If
        Next

        UnitsLabel.Text = originsLayerSpatialRefName
        labS1.Visible = True
        cmbLay1.Visible = True

        cmbCentersLink.Visible = True
        labF1.Visible = True
        Me.UpdNext()

    End Sub
    ''' <summary>
    ''' Choosing a destination reveals the output controls, fills the destination link fields and
    ''' sets the connection options for its geometry.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        labS2.Visible = True
        txtResult.Visible = True

        cmdResultShape.Visible = True

        labF2.Visible = True
        cmbDestLink.Visible = True
        Me.GetFieldsList(cmbLay1.Text, False)
        Me.UpdNext()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output class can only be browsed for after an origins layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            Dim the_Message As MsgBoxResult
            the_Message = MsgBox(stMsgCaptionFillAField, MsgBoxStyle.OkOnly, stWarning)
            Exit Sub
        End If
        Dim FFilter As String = stFFClass
        Dim ownerForm As Form = Me
        ' A cancelled or failed browse clears the output text, which keeps Next disabled.
        If AppContext.Classes_DataFrame(FFilter, theResultOutputClass, ownerForm) = True Then
            txtResult.Text = theResultOutputClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Me.UpdNext()
    End Sub
    ''' <summary>
    ''' Checks the required inputs in order and disables Next at the first one missing. Next is
    ''' enabled only when both layers, both link fields and the output name are all set.
    ''' </summary>
    Private Sub UpdNext()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbCentersLink.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbDestLink.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Not bound by a Handles clause here. Setting Handled to the NumbersOnly result suppresses any
    ''' key that function rejects.
    ''' </summary>
    Private Sub KeyPress1(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim mbTextBox As TextBox = CType(Sender, TextBox)
        Dim keyChar As Char = e.KeyChar

        e.Handled = NativeMethods.NumbersOnly(mbTextBox, keyChar, False) 'select the integers
    End Sub

    ''' <summary>
    ''' Not bound by a Handles clause here; it has the same effect as leaving the second page by
    ''' Next.
    ''' </summary>
    Private Sub SecondPageReached(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.WizardPage2Is()
    End Sub

    Private Sub WizardPage2Is()
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub


    ''' <summary>
    ''' With firstFieldOnly True it fills only the origins link combo and returns early. With False
    ''' it fills the destination link combo, then sets the connection options from that layer's
    ''' geometry.
    ''' </summary>
    Private Sub GetFieldsList(ByVal theNameLayer As String, ByVal firstFieldOnly As Boolean)
        Dim originsMPFeatureLayer As IFeatureLayer
        Dim iField As IField = Nothing
        originsMPFeatureLayer = LayerLookup.ReturnLayerForName(theNameLayer)
        Dim originsIFields As IFields
        Dim originsIFeatureClass As IFeatureClass = originsMPFeatureLayer.FeatureClass
        originsIFields = originsIFeatureClass.Fields

        Dim i As Integer
        Dim fieldType As String

        If firstFieldOnly = True Then
            cmbCentersLink.Items.Clear()
            For i = 0 To originsIFields.FieldCount - 1
                iField = originsIFields.Field(i)
                ' In esriFieldType the small integer, integer, single, double and string types
                ' come at or before esriFieldTypeString, so only numeric and text fields qualify.
                If iField.Type <= esriFieldType.esriFieldTypeString Then
                    'if it is string or numeric
                    cmbCentersLink.Items.Add(iField.Name)
                End If
                ' The OID field is added separately and made the default text. Its type comes
                ' after string, so it is never added twice.
                If iField.Type = esriFieldType.esriFieldTypeOID Then
                    'if it is oid
                    cmbCentersLink.Items.Add(iField.Name)
                    cmbCentersLink.Text = iField.Name
                End If
            Next i
            Exit Sub
        End If

        cmbDestLink.Items.Clear()
        For i = 0 To originsIFields.FieldCount - 1
            iField = originsIFields.Field(i)
            If iField.Type <= esriFieldType.esriFieldTypeString Then
                'if it is string or numeric
                cmbDestLink.Items.Add(iField.Name)
            End If
            If iField.Type = esriFieldType.esriFieldTypeOID Then
                'if it is oid
                cmbDestLink.Items.Add(iField.Name)
                cmbDestLink.Text = iField.Name
            End If

        Next i

        'show link option based on destination geometric type
        fieldType = NativeMethods.ReturnGeometryName(originsIFeatureClass)
        ' Point and raster destinations hide the connection options. Polylines and polygons show
        ' them with wording for each case, and any other geometry name leaves the group as it was.
        If fieldType = stCostPts Or fieldType = stRasters Then
            ConnectOptionsGroup.Visible = False
        ElseIf fieldType = "Polylines" Then
            ConnectOptionsGroup.Visible = True
            ClosestOption.Text = "Closest destination point on its line"
            MiddleOption.Text = "Center of destinations area(points)"
        ElseIf fieldType = stPolgs Then
            ConnectOptionsGroup.Visible = True
            ClosestOption.Text = StringInsideThreeParens
            MiddleOption.Text = stPolygCntrd
        End If

    End Sub

    ''' <summary>
    ''' Each link field choice re-evaluates whether Next may be enabled.
    ''' </summary>
    Private Sub cmbCentersLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCentersLink.SelectedIndexChanged
        Me.UpdNext()
    End Sub

    Private Sub cmbDestLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDestLink.SelectedIndexChanged
        Me.UpdNext()
    End Sub

End Class
End Namespace
