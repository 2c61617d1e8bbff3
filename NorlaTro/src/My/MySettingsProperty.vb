Namespace My

    ''' <summary>
    ''' My.Settings, as the settings designer declares it beside MySettings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.NorlaTro.My.MySettings
            Get
                Return Global.NorlaTro.My.MySettings.Default
            End Get
        End Property

    End Module
End Namespace
