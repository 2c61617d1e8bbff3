' A dialog where the user can test licence-server checkout, clear its fields and close it. The
' constructor wires every handler after the controls exist. Test writes its outcome into
' ResultLabel, and Reset and closing both clear that label.
Option Explicit On

Namespace App
    Friend Class ServerTestForm

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler Me.Load, AddressOf ServerTestForm_Load
        ' Handlers are attached only after InitializeComponent, because the buttons are Nothing
        ' before it and AddHandler would then fail.
        AddHandler Me.FormClosed, AddressOf ServerTestForm_FormClosed
        AddHandler TestButton.Click, AddressOf TestButton_Click
        AddHandler ResetButton.Click, AddressOf ResetButton_Click
        AddHandler CancelButton.Click, AddressOf CancelButton_Click
        AddHandler OkButton.Click, AddressOf OkButton_Click
    End Sub

#End Region
#Region " Private Declarations "

    ''' <summary>
    ''' Declares the Windows user32 function that brings a window to the front, taking its handle as
    ''' IntPtr.
    ''' </summary>
    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

#End Region
    ''' <summary>Shows what the two boxes take.</summary>
    Private Sub ServerTestForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        DescriptionLabel.Text = SharedDefinitions.LicenseServerHelp
    End Sub

    Private Sub ServerTestForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' Clearing the result on close keeps a stale outcome from showing if this instance is
        ' displayed again.
        ResultLabel.Text = String.Empty
    End Sub

    ''' <summary>Asks the licence server for a licence; the server's stand-in refuses, and the refusal is shown.</summary>
    Private Sub TestButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The label text also acts as the outcome flag: empty means checkout succeeded, and
        ' otherwise it holds the short failure message. For example, a False return puts
        ' NoServerShortMessage here, and the next line then pops up the full message.
        ResultLabel.Text = If(KeyTable.ExtensionCheckedOut(), String.Empty, SharedDefinitions.NoServerShortMessage)
        If ResultLabel.Text <> String.Empty Then MsgBox(SharedDefinitions.NoServerMessage)
    End Sub

    Private Sub ResetButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Empties both input boxes and the result in one step, so no result remains next to blank
        ' inputs.
        ServerBox.Text = String.Empty : TcpPortBox.Text = String.Empty : ResultLabel.Text = String.Empty
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' OK closes exactly as Cancel does; neither sets a DialogResult here.
        Me.Close()
    End Sub
End Class
End Namespace
