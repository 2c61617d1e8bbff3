Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports Xunit

''' <summary>
''' A command created by the host keeps the application it gets in OnCreate, where the wizards
''' reach the map through it.
''' </summary>
Public Class ApplicationContextTests

    <Fact>
    Public Sub ACommandCreatedWithTheApplicationKeepsItAndEnablesForAnUnregisteredUser()
        Dim app As New AppRef
        Dim cmd As New JalneVik.CYVOVOAlternative
        cmd.OnCreate(app)
        Assert.Same(app, AppContext.MxApplication)
        Assert.True(cmd.Enabled)
        Assert.Same(CType(app.Document, IMxDocument).FocusMap, CType(AppContext.MxApplication.Document, IMxDocument).FocusMap)
    End Sub

End Class
