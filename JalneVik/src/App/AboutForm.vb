' Builds the about dialog through its designer setup and declares a native call for bringing a
' window to the front.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace App
Partial Friend Class AboutForm

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    ''' <summary>
    ''' Returns nonzero on success; SetLastError keeps the Win32 error code for
    ''' Marshal.GetLastWin32Error.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="SetForegroundWindow", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As Integer
    End Function

End Class
End Namespace
