Option Strict Off
Option Explicit On


Imports System.Windows.Forms

Namespace App
Partial Friend Class PreviewForm

	''' <summary>
	''' Controls declared in the designer file exist only after InitializeComponent has run.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

End Class
End Namespace
