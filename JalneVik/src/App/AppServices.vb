Namespace App
''' <summary>
''' The application and computer objects of the My namespace, for code that reaches them by module.
''' </summary>
Friend Module AppServices

    ''' <summary>The extension's application object (its Info gives the folder the assembly runs from).</summary>
    Friend ReadOnly Property ApplicationInstance() As Global.My.MyApplication
        Get
            Return Global.My.MyProject.Application
        End Get
    End Property

    ''' <summary>The computer object: file system and screen.</summary>
    Friend ReadOnly Property ComputerInstance() As Global.My.MyComputer
        Get
            Return Global.My.MyProject.Computer
        End Get
    End Property

End Module
End Namespace
