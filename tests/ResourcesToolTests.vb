Imports ESRI.ArcGIS.Geoprocessing
Imports Xunit

''' <summary>
''' Texts, images and start-up tables as a tool, a form and a command use them.
''' </summary>
Public Class ResourcesToolTests

    <Fact>
    Public Sub AToolsDisplayNameAndNameAreTheirPlaceholders()
        Dim tool As IGPFunction = New JalneVik.LORBEVANClip()
        ' The tool must return these underscore-prefixed texts exactly as they stand for its
        ' display name and name.
        Assert.Equal("_50250", tool.DisplayName)
        Assert.Equal("_7127", tool.Name)
    End Sub

    <Fact>
    Public Sub TheToolbarFormOpensWithItsImages()
        Using form As New JalneVik.frmETGWCommand()
            ' The form is shown first, so the checks below run against the loaded form and its
            ' loaded images.
            form.Show()
            Assert.True(form.Visible)
            Assert.Equal(New Size(46, 24), form.RunButton.BackgroundImage.Size)
            Assert.NotNull(form.EtgwPanel.BackgroundImage)
        End Using
    End Sub

    <Fact>
    Public Sub AboutEnablesForAnUnregisteredUserOnceTheStartUpTablesAreFilled()
        Dim about As New JalneVik.CYVOVOAbout()
        ' OnCreate gets a freshly made application reference, and only the command's Enabled state
        ' afterwards is checked.
        about.OnCreate(New ESRI.ArcGIS.Framework.AppRef())
        Assert.True(about.Enabled)
    End Sub

End Class
