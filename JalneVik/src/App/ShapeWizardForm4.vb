Namespace App
Partial Class ShapeWizardForm4

    Private FirstDataset As AppContext.DatasetNameInfo
    Private SecondDataset As AppContext.DatasetNameInfo

    Sub New()

        Application.DoEvents()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

        Dim layerNames As New Collection

        ' The lookup result replaces the empty Collection created above.
        layerNames = LayerLookup.GetLayerNames(ResourceLoader.GetString(129704))
        ' A missing list and an empty list both show the same warning and close the form.
        If layerNames Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            ' Exiting here skips the handler wiring below, so the closed form reacts to no wizard
            ' or control events.
            Exit Sub
        End If

        If layerNames.Count = 0 Then
            Dim iret As MsgBoxResult
            iret = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            AddHandler Me.Load, Sub(sender As Object, e As System.EventArgs) Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
        For i As Integer = 1 To layerNames.Count
            LayoutComboBox.Items.Add(layerNames(i))
        Next
        WizardPage1.HelpText = ResourceLoader.GetString(212670)
        ' The second page reuses the first page's help text.
        WizardPage2.HelpText = WizardPage1.HelpText

        ' Handlers are attached only after at least one layer name is loaded.
        AddHandler MyBase.KeyDown, AddressOf Form_KeyDown
        AddHandler Wizard.CancelClick, AddressOf Wizard_CancelClick
        AddHandler Wizard.HelpClick, AddressOf Wizard_HelpClick
        AddHandler Wizard.FinishClick, AddressOf Wizard_FinishClick
        AddHandler Wizard.OnMoveNext, AddressOf Wizard_OnMoveNext
        AddHandler ResultShapeButton.Click, AddressOf ResultShapeButton_Click
        AddHandler LayoutComboBox.SelectedIndexChanged, AddressOf LayoutComboBox_SelectedIndexChanged
        AddHandler Option3.Click, AddressOf Option_Click
        AddHandler Option2.Click, AddressOf Option_Click
        AddHandler Option1.Click, AddressOf Option_Click
        AddHandler Par1TextBox.KeyPress, AddressOf ParTextBox_KeyPress
        AddHandler Par1TextBox.TextChanged, AddressOf ParTextBox_TextChanged
        AddHandler Par4TextBox.KeyPress, AddressOf ParTextBox_KeyPress
        AddHandler Par4TextBox.TextChanged, AddressOf ParTextBox_TextChanged
        AddHandler Par3TextBox.KeyPress, AddressOf ParTextBox_KeyPress
        AddHandler Par3TextBox.TextChanged, AddressOf ParTextBox_TextChanged
        AddHandler Par2TextBox.KeyPress, AddressOf ParTextBox_KeyPress
        AddHandler Par2TextBox.TextChanged, AddressOf ParTextBox_TextChanged
        AddHandler Layout1ComboBox.SelectedIndexChanged, AddressOf Layout1ComboBox_SelectedIndexChanged

    End Sub

    ''' <summary>F1 opens the help, as the Help button does.</summary>
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then Wizard_HelpClick()
    End Sub

    Private Sub Wizard_HelpClick()
        HelpNative.ShowHelp(Me.Handle.ToInt32(), String.Empty)
    End Sub

    Private Sub Wizard_CancelClick()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Neither this form nor its twin ResultWizardForm names the operation the options and
    ''' parameters feed, so Finish only ends the wizard.
    ''' </summary>
    Private Sub Wizard_FinishClick()
        Me.Close()
    End Sub

    ''' <summary>Arriving on the parameter page checks the parameters for Finish.</summary>
    Private Sub Wizard_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        If page Is WizardPage3 Then SetFinish()
    End Sub

    ''' <summary>Picks the output; a cancelled dialog clears the box, which turns Next off.</summary>
    Private Sub ResultShapeButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If AppContext.getOutputName(Me.Text, FirstDataset, Me) Then ResultTextBox.Text = FirstDataset.fullName Else ResultTextBox.Text = String.Empty
        SetNext()
    End Sub

    ''' <summary>The unit label shows the units of the chosen layer's spatial reference.</summary>
    Private Sub LayoutComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerLookup.getFeatureLayeFromMap(LayoutComboBox.Text)
        If pFLayer IsNot Nothing Then UnitsLabel.Text = NativeMethods.getUnits(CType(pFLayer.FeatureClass, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference)
        SetNext()
    End Sub

    Private Sub Option_Click(ByVal sender As Object, ByVal e As EventArgs)
        SetFinish()
    End Sub

    Private Sub ParTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Coordinates and offsets may be negative.
        e.Handled = NativeMethods.FilterDoubleInput(CType(sender, TextBox), e.KeyChar, True)
    End Sub

    Private Sub ParTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetFinish()
    End Sub

    Private Sub Layout1ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetFinish()
    End Sub

    ''' <summary>Next needs a chosen layer and an output name.</summary>
    Private Sub SetNext()
        Wizard.CurrentPage.NextEnabled = LayoutComboBox.SelectedIndex >= 0 AndAlso ResultTextBox.Text <> String.Empty
    End Sub

    ''' <summary>Finish needs a number in each parameter box.</summary>
    Private Sub SetFinish()
        Wizard.CurrentPage.FinishEnabled = {Par1TextBox, Par2TextBox, Par3TextBox, Par4TextBox}.All(Function(t) IsNumeric(t.Text))
    End Sub

End Class
End Namespace
