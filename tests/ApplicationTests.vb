Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports Xunit

''' <summary>
''' The host's side of a command: the application object is handed to OnCreate, as the host does
''' when it loads the extension's commands.
''' </summary>
Public Class ApplicationTests

    ''' <summary>An application of the host that is not the map application.</summary>
    Private Class OtherApplication
        Implements IApplication
        Public ReadOnly Property Document As IDocument Implements IApplication.Document
        Public Function FindExtensionByCLSID(extensionCLSID As UID) As Object Implements IApplication.FindExtensionByCLSID
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub ACommandEnablesOnlyWhenCreatedInTheMapApplication()
        Dim cmd As New JalneVik.ETGWHelp
        cmd.OnCreate(New AppRef)
        Assert.True(cmd.Enabled)
        cmd.OnCreate(New OtherApplication)
        Assert.False(cmd.Enabled)
    End Sub

End Class
