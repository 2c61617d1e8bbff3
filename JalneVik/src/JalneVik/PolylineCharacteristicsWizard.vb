' Lets the user pick a polyline layer from the map and then either write line attributes into that
' layer's own feature class or build a new feature class that holds them and is added to the focus
' map. The constructor fills the layer combo box. The option buttons, the layer choice and the
' save dialog show or hide the output controls and call ETFinishAvailable, so Finish is enabled
' only when the inputs are complete. outFC carries the chosen output from the save dialog to the
' finish handler. FinishClick checks the name, the feature class and a limit, then runs the update
' or the creation and shows the outcome in a ResultLogoForm before closing the wizard.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem

Namespace JalneVik
Public Class PolylineCharacteristicsWizard
    ''' <summary>
    ''' Output dataset filled in by the save dialog in cmdResultShape_Click; FinishClick reads its
    ''' fullName, locationPath, baseName, locationCategory and classReplace when a new output is
    ''' chosen.
    ''' </summary>
    Dim outFC As App.AppContext.DatasetNameInfo

    Public Sub New()
        MyBase.New()

        ' Lets pending window messages be processed before the form's controls are built.
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'fill the combobox with layers:
        Dim layers As Collection = New Collection
        Dim shapeType As String
        shapeType = "Polyline"
        ' Nothing and an empty collection are handled alike: a message is shown, the form is
        ' closed and the constructor returns early, so HelpText is not set on that path.
        layers = App.LayerLookup.GetFeatureLayers(shapeType)
        If layers Is Nothing Then
            Dim reply As MsgBoxResult
            Dim TitelText As String
            TitelText = SharedResources.xmlFileUtilities.readString("NoFeatClassFoundCaption")
            reply = MsgBox(SharedResources.xmlFileUtilities.readString("NoFeatClassFound"), MsgBoxStyle.OkOnly, TitelText)
            Me.Close()
            Exit Sub
        ElseIf layers.Count = 0 Then
            Dim reply As MsgBoxResult
            Dim TitelText As String
            TitelText = SharedResources.xmlFileUtilities.readString("NoFeatClassFoundCaption")
            reply = MsgBox(SharedResources.xmlFileUtilities.readString("NoFeatClassFound"), MsgBoxStyle.OkOnly, TitelText)
            Me.Close()
            Exit Sub
        Else
            Dim i As Integer
            ' Collection indices start at 1, so the loop runs from 1 to Count inclusive.
            For i = 1 To layers.Count Step 1
                Call cmbLay.Items.Add(layers.Item(i))
            Next i
        End If

        Me.ResultPage.HelpText = SharedResources.xmlFileUtilities.readString("HelpTextStartPage")

    End Sub

    Private Sub PolylineCharacteristicsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim helpTopic As String
        ' F1 opens the help topic for this wizard, the same topic the wizard's Help button opens.
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            helpTopic = "PolylineCharacteristicsWizard"
            App.HelpNative.ShowHelp(Me.Handle.ToInt32, helpTopic)
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Dim helpTopic As String
        helpTopic = "PolylineCharacteristicsWizard"
        App.HelpNative.ShowHelp(Me.Handle.ToInt32, helpTopic)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Ans As MsgBoxResult
        ' The wizard closes only if the user answers Yes; any other answer leaves it open with its
        ' inputs unchanged.
        Ans = MsgBox(SharedResources.xmlFileUtilities.readString("CancelText"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, SharedResources.xmlFileUtilities.readString("CancelCaption"))
        If Ans = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal MoveToPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = CType(App.AppContext.MxApplication, IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim sameDataset As Boolean
        Dim doFractal As Boolean
        Dim updated As Boolean
        Dim NewFC As App.ResultLogoForm
        Dim pFLayer As IFeatureLayer
        Dim pFeatCl As IFeatureClass
        Dim pFC As IFeatureClass
        Dim Titel As String
        Dim sLayerName As String
        Dim outFile As String
        Dim sOutputName As String
        Dim limitShown As Boolean
        Dim MsgBoxText As String
        Dim Dresult As DialogResult

        Try
            Titel = Me.Text
            sLayerName = cmbLay.Text
            ' sameDataset mirrors the SameOption button: True writes into the input class, False
            ' creates the class named by outFC.
            If Me.SameOption.Checked = True Then
                sameDataset = True
            Else
                sameDataset = False
            End If
            sOutputName = outFC.fullName

            'check if the name is ok
            If sameDataset = False AndAlso outFC.classReplace = True AndAlso App.AppContext.CheckFeatureClassName(outFC.locationPath, outFC.baseName, outFC.locationCategory) = False Then
                ' This check runs only for a new output whose classReplace flag is True. On
                ' failure the error is shown in red in the wizard's description. txtResult is then
                ' cleared, so ETFinishAvailable disables Finish until a new name is chosen.
                Me.MainWizard.labDescription.Text = SharedResources.xmlFileUtilities.readString("StringError0") & outFC.fullName & SharedResources.xmlFileUtilities.readString("StringError2")
                Me.MainWizard.labDescription.ForeColor = Drawing.Color.Red
                Me.txtResult.Text = ""
                ETFinishAvailable()
                Exit Sub
            End If


            ' outFile starts empty and is handed to CheckFeatureClass. Whatever text it holds
            ' afterwards is used as the message in the result form.
            outFile = String.Empty

            NewFC = New App.ResultLogoForm

            NewFC.Text = Titel
            pFC = Nothing
            pFLayer = App.LayerLookup.GetFeatureLayerByName(sLayerName)
            pFeatCl = pFLayer.FeatureClass

            ' When CheckFeatureClass returns False, its message is shown in the result form,
            ' placed 20 pixels up and left of the wizard. The wizard then closes without
            ' processing anything.
            If App.KeyTable.CheckFeatureClass(pFeatCl, outFile, Nothing) = False Then
                NewFC.ResultLabel.Text = outFile
                NewFC.StartPosition = FormStartPosition.Manual
                NewFC.Left = Me.Left - 20
                NewFC.Top = Me.Top - 20
                NewFC.Owner = Owner
                Dresult = NewFC.ShowDialog
                NewFC.Dispose()

                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            doFractal = FractionCheck.Checked
            MsgBoxText = SharedResources.xmlFileUtilities.readString("Processing")
            Call App.DialogHelper.ReportStatus(MsgBoxText, Titel, True)
            ' The input's feature count is passed to GetLimit together with 100. If CheckLimit
            ' rejects the result, a notice is shown, the status is reset and the wizard closes
            ' without processing.
            If App.KeyTable.CheckLimit(App.KeyTable.GetLimit(100, pFeatCl.FeatureCount(Nothing))) = False Then
                limitShown = App.NativeMethods.ShowLimitNotice(Titel)
                MsgBoxText = SharedResources.xmlFileUtilities.readString("Fertig")
                Call App.DialogHelper.ReportStatus(MsgBoxText, Titel, True)
                Call App.DialogHelper.ReportStatus(SharedResources.xmlFileUtilities.readString("StatusReady"), "", False)
                NewFC.Dispose()
                Me.Close()
                Me.Finalize()
                Exit Sub
            End If

            If sameDataset Then
                'update the same table
                updated = App.FeatureClassBuilder.UpdateLineAttributes(pFeatCl, doFractal, 5)
                If updated Then
                    NewFC.ResultLabel.Text = SharedResources.xmlFileUtilities.readString("FeatClUpdated")
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("Fertig")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, Titel, True)
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("StatusReady")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, "", False)
                Else
                    ' If CheckFeatureClass left outFile empty, the failure message is the generic
                    ' InteractionTable1 text; otherwise outFile is shown.
                    If outFile = String.Empty Then
                        NewFC.ResultLabel.Text = SharedResources.xmlFileUtilities.readString("InteractionTable1")
                    Else
                        NewFC.ResultLabel.Text = outFile
                    End If
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("Fehler")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, Titel, True)
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("StatusReady")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, "", False)
                End If
            Else
                ' Builds the new class at sOutputName from the input class. A Nothing result means
                ' failure; on success the class is added to the current focus map.
                pFC = App.FeatureClassBuilder.CreateLineAttributeClass(pFeatCl, sOutputName, doFractal, 5)
                If pFC IsNot Nothing Then
                    Call App.LayerLookup.AddToMap(pFC, pMap)
                    NewFC.ResultLabel.Text = SharedResources.xmlFileUtilities.readString("FeatClUpdated")
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("Fertig")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, Titel, True)
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("StatusReady")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, "", False)
                Else
                    If outFile = String.Empty Then
                        NewFC.ResultLabel.Text = SharedResources.xmlFileUtilities.readString("InteractionTable1")
                    Else
                        NewFC.ResultLabel.Text = outFile
                    End If
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("Fehler")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, Titel, True)
                    MsgBoxText = SharedResources.xmlFileUtilities.readString("StatusReady")
                    Call App.DialogHelper.ReportStatus(MsgBoxText, "", False)
                End If
            End If
            ' The result form opens at the wizard's own position, unlike the early exit, which
            ' offsets it by 20 pixels.
            NewFC.StartPosition = FormStartPosition.Manual
            NewFC.Left = Me.Left
            NewFC.Top = Me.Top
            NewFC.Owner = Owner
            Dresult = NewFC.ShowDialog
            NewFC.Dispose()

            'unload form and finish
            Me.Close()
            Me.Finalize()

        Catch ex As Exception
            ' An exception resets the status bar and shows its message. The wizard is not closed
            ' on this path, so the user can change the inputs and try again.
            Call App.DialogHelper.ReportStatus(SharedResources.xmlFileUtilities.readString("StatusReady"), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' The document and map references are shared with the host and are left for it to manage.
        End Try

    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the option group. The output name controls appear only while
    ''' SameOption is unchecked, and Finish is then re-evaluated.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim sTable As Collection

        sTable = New Collection

        Me.OptionGroup.Visible = True
        Me.ShapeNoteLabel.Visible = Not SameOption.Checked
        Me.txtResult.Visible = Not SameOption.Checked
        Me.cmdResultShape.Visible = Not SameOption.Checked
        ETFinishAvailable()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim sDialogTitle As String

        ' A layer must be chosen before an output can be named.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(SharedResources.xmlFileUtilities.readString("SelectFeatureClass"), MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        sDialogTitle = SharedResources.xmlFileUtilities.readString("PolylineChars")
        ' A cancelled dialog clears txtResult, and with a new output selected ETFinishAvailable
        ' then disables Finish.
        If App.AppContext.ShowSaveDialog(sDialogTitle, outFC, Me) = True Then
            Me.txtResult.Text = outFC.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        ETFinishAvailable()

    End Sub

    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyChar As Char
        Dim tmpTxt As System.Windows.Forms.TextBox
        tmpTxt = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        ' SpecialKeyPress decides on each typed character; a True result sets Handled, which stops
        ' the character from reaching the text box.
        eventArgs.Handled = App.NativeMethods.SpecialKeyPress(tmpTxt, KeyChar, False)
    End Sub

    ''' <summary>
    ''' Enables Finish only when a layer is selected and, for a new output, txtResult is not empty.
    ''' For example, a selected layer with NewOption checked and an empty txtResult leaves Finish
    ''' disabled; checking SameOption instead enables it.
    ''' </summary>
    Private Sub ETFinishAvailable()
        Dim ColName As String
        ColName = System.String.Empty

        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If SameOption.Checked = False Then
            If txtResult.Text = System.String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub SameOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SameOption.Click
        ' The input class itself receives the results, so the output name controls are hidden.
        Me.ShapeNoteLabel.Visible = False
        Me.txtResult.Visible = False
        Me.cmdResultShape.Visible = False
        Call ETFinishAvailable()
    End Sub

    Private Sub NewOption_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NewOption.CheckedChanged
        ' Raised whenever NewOption's checked state changes, in either direction, and each time it
        ' shows the output name controls before re-evaluating Finish.
        Me.ShapeNoteLabel.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Call ETFinishAvailable()
    End Sub

End Class
End Namespace
