Namespace App
Partial Class ShapeWizardForm4

    Private FirstDataset As AppContext.DatasetNameInfo
    Private SecondDataset As AppContext.DatasetNameInfo

    Sub New()

        Application.DoEvents()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

        Dim SMenuList As New Collection

        ' The lookup result replaces the empty Collection created above.
        SMenuList = LayerLookup.GetLayerNames(ResourceLoader.GetString(129704))
        ' A missing list and an empty list both show the same warning and close the form.
        If SMenuList Is Nothing Then
            MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            ' Exiting here skips the handler wiring below, so the closed form reacts to no wizard
            ' or control events.
            Exit Sub
        End If

        If SMenuList.Count = 0 Then
            Dim iret As MsgBoxResult
            iret = MsgBox(ResourceLoader.GetString(203921), MsgBoxStyle.OkOnly, ResourceLoader.GetString(203980))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
        For i As Integer = 1 To SMenuList.Count
            LayoutComboBox.Items.Add(SMenuList(i))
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

End Class
End Namespace
