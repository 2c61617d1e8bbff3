' The host's part: the program's start. It stands in for the desktop GIS that loads the extension.
Module Program
    Public Function Main(ByVal args() As String) As Integer
        Return 0
    End Function
End Module
