Imports System.Configuration

Namespace My
    ''' <summary>
    ''' The settings are kept by UserSettingsFile: Mono's own provider writes user.config to one folder
    ''' and reads it from another, so what Save wrote never came back.
    ''' </summary>
    <SettingsProvider(GetType(UserSettingsFile))>
    Partial Friend NotInheritable Class MySettings
    End Class

    ''' <summary>
    ''' Keeps the user settings in one XML file in the user's application data folder. Save writes the
    ''' values; a reload or a new settings object reads them back, and a setting the file lacks keeps
    ''' its default.
    ''' </summary>
    Friend Class UserSettingsFile
        Inherits SettingsProvider

        Public Overrides Property ApplicationName As String = GetType(UserSettingsFile).Assembly.GetName().Name

        Public Overrides Sub Initialize(ByVal name As String, ByVal config As System.Collections.Specialized.NameValueCollection)
            MyBase.Initialize(If(name, NameOf(UserSettingsFile)), config)
        End Sub

        Private ReadOnly Property FilePath() As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ApplicationName, "user.config")
            End Get
        End Property

        Private Function Saved() As XElement
            Return If(IO.File.Exists(FilePath), XElement.Load(FilePath), <settings/>)
        End Function

        Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal properties As SettingsPropertyCollection) As SettingsPropertyValueCollection
            Dim file As XElement = Saved()
            Dim values As New SettingsPropertyValueCollection
            For Each p As SettingsProperty In properties
                Dim v As New SettingsPropertyValue(p)
                Dim e As XElement = file.<setting>.FirstOrDefault(Function(x) x.@name = p.Name)
                If e IsNot Nothing Then v.SerializedValue = e.Value : v.IsDirty = False
                values.Add(v)
            Next
            Return values
        End Function

        Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal values As SettingsPropertyValueCollection)
            Dim file As XElement = Saved()
            ' Only the values set since they were read are written; the others stay as the file has them.
            For Each v As SettingsPropertyValue In values.Cast(Of SettingsPropertyValue)().Where(Function(x) x.IsDirty)
                file.<setting>.Where(Function(x) x.@name = v.Name).Remove()
                file.Add(<setting name=<%= v.Name %>><%= CStr(v.SerializedValue) %></setting>)
            Next
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
            file.Save(FilePath)
        End Sub
    End Class
End Namespace
