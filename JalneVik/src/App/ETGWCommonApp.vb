Namespace ETGWCommonApp
''' <summary>
''' The usage state of a licence taken from the licence server (SharedDefinitions._usageState).
''' </summary>
Public Class ETGuse

    ''' <summary>Gives the licence back to the licence server; its stand-in refuses.</summary>
    Public Function ReleaseLicense() As Boolean
        Return App.KeyTable.ReturnLicense()
    End Function

End Class
End Namespace
