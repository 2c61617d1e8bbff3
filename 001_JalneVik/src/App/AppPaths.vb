Namespace App
Module AppPaths

    ''' <summary>
    ''' Evaluated once, on first use of the module: program folder plus a resource-supplied suffix.
    ''' </summary>
    Private m_DataPath As String = My.Application.Info.DirectoryPath & ResourceLoader.ane(66068)
    Private m_Loaded As Boolean = False

End Module
End Namespace
