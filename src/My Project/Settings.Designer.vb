Namespace My

    'The program's settings, read from SLUpdate.exe.config (app.config).
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        'The download site: the software, the updates and SLUpdate.ini are read from here.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://downloads.example/software/")> _
        Public ReadOnly Property strDownloadSite() As String
            Get
                Return CType(Me("strDownloadSite"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SLUpdate.My.MySettings
            Get
                Return Global.SLUpdate.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
