Option Strict On
Option Explicit On

Namespace My

    'The program's settings, read from DuoBooster.exe.config (applicationSettings).
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        'The folder the stations share their Vety<Stanice>.csv files in; a relative path is taken inside the data folder.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Spolecne")> _
        Public ReadOnly Property SpolecnaSlozka() As String
            Get
                Return CType(Me("SpolecnaSlozka"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.DuoBooster.My.MySettings
            Get
                Return Global.DuoBooster.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
