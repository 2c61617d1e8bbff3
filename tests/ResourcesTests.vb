Imports Xunit

''' <summary>
''' The extension's own settings through SettingsAccessor, as the main window keeps its place.
''' </summary>
Public Class ResourcesTests

    <Fact>
    Public Sub ASettingSurvivesSaveAndAReload()
        Dim settings = App.SettingsAccessor.Settings
        Dim before As Integer = settings.wizLeft
        Dim category As String = settings.activeCategory
        ' The Finally block puts back the old left position and category and saves them again, so
        ' a failed assertion cannot leave the changed values in the stored settings.
        Try
            settings.wizLeft = before + 37
            settings.activeCategory = "Polygon"
            settings.Save()
            ' Overwriting both values before Reload shows that the asserted values come back from
            ' the saved store and not from memory.
            settings.wizLeft = 1
            settings.activeCategory = String.Empty
            settings.Reload()
            Assert.Equal(before + 37, settings.wizLeft)
            Assert.Equal("Polygon", settings.activeCategory)
        Finally
            settings.wizLeft = before
            settings.activeCategory = category
            settings.Save()
        End Try
    End Sub

End Class
