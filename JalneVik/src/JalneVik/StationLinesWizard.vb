' Shows a two-page wizard that builds station lines along the features of a chosen map layer. The
' constructor fills the layer combo from a filtered layer list. Choosing a layer and an output
' name through the name dialog unlocks the second page, where checkResult and checkProperties gate
' the Next and Finish buttons. On Finish, the distance, side and origin settings are read and
' passed with the input feature class and the chosen name to BufferBuilder.StationLines. A
' non-empty result is added to the focus map, a result form is shown, and the wizard closes.
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Public Class StationLinesWizard

	''' <summary>
	''' Holds the output dataset name set by the name dialog. Its fullName fills txtResult and names
	''' the output on Finish, and its classReplace and location fields drive the class-name check
	''' there.
	''' </summary>
	Private g_pSelectedName As AppContext.DatasetNameInfo
	Private g_pInputName As AppContext.DatasetNameInfo

	Public Sub New()
		MyBase.New()
		System.Windows.Forms.Application.DoEvents()
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		Dim i As Integer
		Dim v_Layers As New Collection
		Dim v_Filter As String = ResourceLoader.GetString(9338)
		v_Layers = LayerLookup.GetLayers(v_Filter)
		' A missing list and an empty list end the same way: a message, then the form closes
		' before any items or help text are set.
		If v_Layers Is Nothing Then
			MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
			Me.Close()
			Exit Sub
		End If
		If v_Layers.Count = 0 Then
			MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
			Me.Close()
			Exit Sub
		End If
		' Collection is 1-based, so indexing runs from 1 to Count.
		For i = 1 To v_Layers.Count
			cmbLay.Items.Add(v_Layers(i))
		Next
		FirstPage.HelpText = ResourceLoader.GetString(262546)
		' Both pages share the same help text.
		SecondPage.HelpText = FirstPage.HelpText
	End Sub

	Private Sub StationLinesWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		If KeyCode = System.Windows.Forms.Keys.F1 Then
			Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(262414))
		End If
	End Sub

	Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
		Call HelpNative.ShowHelp(Me.Handle.ToInt32, ResourceLoader.GetString(262414))
	End Sub

	Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
		Dim v_Response As MsgBoxResult
		v_Response = MsgBox(ResourceLoader.GetString(203355), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceLoader.GetString(203440))
		If v_Response = MsgBoxResult.Yes Then Me.Close()
	End Sub

	Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
		' Re-evaluates Finish on arrival at the second page so it reflects text typed before the
		' move.
		If NextPage Is SecondPage Then
			Call checkProperties()
		End If
	End Sub

	Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
		Dim v_app As ESRI.ArcGIS.Framework.IApplication = AppContext.MxApplication

		Dim v_doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = v_app.Document
		Dim v_MyMap As ESRI.ArcGIS.Carto.IMap = v_doc.FocusMap
		Try
			Dim v_Title As String
			Dim v_LayOutLayer As String

			v_Title = Me.Text
			v_LayOutLayer = Me.cmbLay.Text

			Dim v_FullFCName As String = g_pSelectedName.fullName

			' When the chosen name replaces an existing class, CheckClassName must pass. Otherwise
			' the description turns red, the output name is cleared, and nothing is built.
			If g_pSelectedName.classReplace Then
				If Not AppContext.CheckClassName(g_pSelectedName.locationPath, g_pSelectedName.baseName, g_pSelectedName.locationCategory) Then
					MainWizard.labDescription.Text = ResourceLoader.GetString(203465) & g_pSelectedName.fullName & ResourceLoader.GetString(203500)
					MainWizard.labDescription.ForeColor = Color.Red
					txtResult.Text = ""
					Exit Sub
				End If
			End If

			'defines parameters
			Dim v_Offset As Double
			' The guard keeps CDbl from failing on an empty box. The value is reset to 0 or
			' re-read below anyway, depending on the origin option.
			If Me.LengthTextBox.Text <> String.Empty Then
				v_Offset = CDbl(Me.LengthTextBox.Text)
			Else
				v_Offset = 0
			End If

			' Finish is enabled only when this text parses to a positive number, and
			' checkProperties reruns on every edit, so CDbl receives a valid value here.
			Dim v_Dist As Double = CDbl(Me.StationDistTextBox.Text)

			'-------------------------------------------------------------------------------------------------------------
			'verify direction
			Dim v_direction As String
			' The third side value is the fallback whenever neither of the first two options is
			' checked.
			If Side0Option.Checked = True Then
				v_direction = "BOTH_SIDES"
			ElseIf Side1Option.Checked = True Then
				v_direction = "LEFT"
			Else
				v_direction = "RIGHT"
			End If

			'-------------------------------------------------------------------------------------------------------------
			'verify length
			Dim v_line_start As Boolean = Length1Option.Checked
			Dim v_line_end As Boolean = Length2Option.Checked


			Dim v_From As String = String.Empty

			' Length1 means START and Length2 means END, both with a zero offset. Any other choice
			' takes the origin text from resources and the offset from the length box, so "25"
			' becomes 25.0, and non-numeric text stops here with a message.
			If v_line_start Then
				v_From = "START"
				v_Offset = 0
			ElseIf v_line_end Then
				v_From = "END"
				v_Offset = 0
			Else
				v_From = ResourceLoader.GetString(94100)
				If Not (IsNumeric(LengthTextBox.Text)) Then
					MsgBox(ResourceLoader.GetString(262447), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
					Exit Sub
				Else
					v_Offset = CDbl(Me.LengthTextBox.Text)
				End If
			End If

			Dim v_Ris As String = String.Empty
			Dim v_frm As New ResultLogoForm

			'verifies name duplicates
			v_frm.Text = v_Title
			Dim v_fcOutput As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
			Dim v_fLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GetLayer(v_LayOutLayer)
			Dim v_fClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = v_fLayer.FeatureClass

			' Checks the input feature class. On failure, its message in v_Ris is shown in the
			' result form, placed 20 pixels up and left of the wizard, and then the wizard closes.
			If Not KeyTable.CheckDatasetName(v_fClass, v_Ris, Nothing) Then
				v_frm.ResultLabel.Text = (v_Ris)
				v_frm.StartPosition = FormStartPosition.Manual
				v_frm.Left = Me.Left - 20
				v_frm.Top = Me.Top - 20
				v_frm.Owner = Me.Owner
				v_frm.ShowDialog()
				v_frm.Dispose()

				Me.Close()
				Finalize()
				Exit Sub
			End If

			' Every later path, including the Catch, writes the resource 54036 entry with False
			' after this opening entry.
			DialogHelper.WriteLog(ResourceLoader.GetString(155480), v_Title, True)

			' The input feature count goes through CheckFeatureCount with 100 and then
			' IsWithinLimit. When that fails, a limit message and log entries are written and the
			' wizard closes without building anything.
			If Not KeyTable.IsWithinLimit(KeyTable.CheckFeatureCount(100, v_fClass.FeatureCount(Nothing))) Then
				Dim v_e As Boolean
				v_e = NativeMethods.ShowLimitMessage(v_Title)
				Dim v_w As Boolean = DialogHelper.WriteLog(ResourceLoader.GetString(54127), v_Title, True)
				DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
				v_frm.Dispose()
				Me.Close()
				Finalize()
				Exit Sub
			End If


			' A Nothing result is treated as failure. v_Ris is shown if the dataset check filled
			' it, otherwise a generic message.
			v_fcOutput = BufferBuilder.StationLines(v_fClass, v_FullFCName, v_Dist, v_direction, v_From, v_Offset)
			If Not v_fcOutput Is Nothing Then
				Call LayerLookup.AddLayerToMap(v_fcOutput, v_MyMap)
				v_frm.ResultLabel.Text = ResourceLoader.GetString(137087)
				Dim e As Boolean = DialogHelper.WriteLog(ResourceLoader.GetString(54127), v_Title, True)
				DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
			Else
				If v_Ris = String.Empty Then
					v_frm.ResultLabel.Text = ResourceLoader.GetString(203690)
				Else
					v_frm.ResultLabel.Text = v_Ris
				End If
				Dim ris2 As Boolean = DialogHelper.WriteLog(ResourceLoader.GetString(54021), v_Title, True)
				Dim v_dr As Boolean = DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
			End If


			v_frm.StartPosition = FormStartPosition.Manual
			v_frm.Left = Me.Left
			v_frm.Top = Me.Top
			v_frm.Owner = Me.Owner
			v_frm.ShowDialog()
			v_frm.Dispose()

			Me.Close()
			Finalize()
		Catch ex As Exception
			' Any exception in the Finish path is reported in a message box and the wizard stays
			' open.
			DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
			MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
		Finally
			' The document and map references are shared with the host and are left for it to manage.
		End Try
	End Sub

	Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
		Dim v_Fcl As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.GetLayer(cmbLay.Text)
		Dim pLayFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = v_Fcl.FeatureClass
		Dim poGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = pLayFC
		Dim poSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference2 = poGeoDataset.SpatialReference

		' Both unit labels show the factory-code text of the layer's spatial reference.
		Me.LengthUnitsLabel.Text = NativeMethods.GetSpatialReferenceFactoryCode(poSpatialRef)
		StationUnitsLabel.Text = LengthUnitsLabel.Text

		' When an origin option is disabled, Length0Option is checked so a disabled option cannot
		' stay selected.
		If NativeMethods.IsPolyline(pLayFC) Then
			Me.Length1Option.Enabled = True
		Else
			Me.Length1Option.Enabled = False
			Me.Length0Option.Checked = True
		End If

		If NativeMethods.IsNetwork(pLayFC) Then
			Me.Length2Option.Enabled = True
		Else
			Me.Length2Option.Enabled = False
			Me.Length0Option.Checked = True
		End If

		' The output-name controls become visible only once a layer has been chosen.
		labS1.Visible = True
		txtResult.Visible = True
		cmdResultShape.Visible = True
		checkResult()
	End Sub

	'opens name wizard
	Private Sub callName_ET(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
		' A layer must be chosen before an output name can be set.
		If cmbLay.SelectedIndex < 0 Then
			Dim mess As MsgBoxResult = MsgBox(ResourceLoader.GetString(205145), MsgBoxStyle.OkOnly, ResourceLoader.GetString(148))
		Else

			Dim v_LyrNam As String = ResourceLoader.GetString(203880)
			' A False return clears the name, which disables Next through checkResult.
			Dim v_resName As Boolean = AppContext.CallFormEtName(v_LyrNam, g_pSelectedName, Me)
			If v_resName Then
				Me.txtResult.Text = g_pSelectedName.fullName
			Else
				Me.txtResult.Text = String.Empty
			End If
			checkResult()
		End If
	End Sub

	''' <summary>
	''' Next is enabled only when a layer is selected and an output name is set.
	''' </summary>
	Private Sub checkResult()
		If cmbLay.SelectedIndex < 0 Then
			MainWizard.CurrentPage.NextEnabled = False
		ElseIf txtResult.Text = String.Empty Then
			MainWizard.CurrentPage.NextEnabled = False
		Else
			MainWizard.CurrentPage.NextEnabled = True
		End If
	End Sub

	''' <summary>
	''' Finish needs a station distance that parses to a value above zero. With Length0Option
	''' checked, the length must also parse above zero. For example, distance "10" with an empty
	''' length disables Finish, and length "5" enables it.
	''' </summary>
	Private Sub checkProperties()
		Dim dValue As Double
		If StationDistTextBox.Text = String.Empty Then
			MainWizard.CurrentPage.FinishEnabled = False
		ElseIf Not Double.TryParse(StationDistTextBox.Text, dValue) OrElse dValue <= 0 Then
			MainWizard.CurrentPage.FinishEnabled = False
		Else
			If Me.Length0Option.Checked Then
				If LengthTextBox.Text = String.Empty Then
					MainWizard.CurrentPage.FinishEnabled = False
					Exit Sub
				End If
				If Not Double.TryParse(LengthTextBox.Text, dValue) OrElse dValue <= 0 Then
					MainWizard.CurrentPage.FinishEnabled = False
					Exit Sub
				End If
			End If
			MainWizard.CurrentPage.FinishEnabled = True
		End If
	End Sub

	Private Sub txtLen_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles LengthTextBox.KeyPress, StationDistTextBox.KeyPress
		Dim KeyAscii As Char = eventArgs.KeyChar
		Dim eventSenderTB As System.Windows.Forms.TextBox = eventSender
		' Setting Handled stops the TextBox from inserting the character, so a keystroke is
		' dropped whenever IsValidDecimal returns True.
		eventArgs.Handled = NativeMethods.IsValidDecimal(eventSenderTB, KeyAscii, False)
	End Sub

	Private Sub txtLen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LengthTextBox.TextChanged, _
		StationDistTextBox.TextChanged
		checkProperties()
	End Sub

	Private Sub OptionButton0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Length0Option.CheckedChanged
	End Sub

	Private Sub OptionButton02_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Length2Option.CheckedChanged
	End Sub

	''' <summary>
	''' Clicking an origin option reruns the Finish check, because only Length0Option needs the
	''' length value.
	''' </summary>
	Private Sub OptionButton02_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Length2Option.Click, Length1Option.Click, Length0Option.Click
		checkProperties()
	End Sub

	Private Sub OptionButton01_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Length1Option.CheckedChanged
	End Sub
End Class
End Namespace
