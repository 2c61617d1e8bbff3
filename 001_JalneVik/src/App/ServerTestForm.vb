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
        AddHandler Me.FormClosed, AddressOf ServerTestForm_FormClosed
        ' Runs after InitializeComponent; before it, the button fields are Nothing and AddHandler
        ' would throw.
        AddHandler TestButton.Click, AddressOf TestButton_Click
        AddHandler ResetButton.Click, AddressOf ResetButton_Click
        ' This is the shadowing Button field, not Form.CancelButton.
        AddHandler CancelButton.Click, AddressOf CancelButton_Click
        AddHandler OkButton.Click, AddressOf OkButton_Click
    End Sub

#End Region
#Region " Private Declarations "

    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

#End Region
End Class
End Namespace
