' The application settings that the code reads through My.Settings, kept in
' TreMuriLibrariesManager.exe.config (from App.config); Settings.settings lists them.

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' UI language: "en-US" gives English, any other value Italian.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("it-IT")>
        Public ReadOnly Property Lingua() As String
            Get
                Return CType(Me("Lingua"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.TreMuriLibrariesManager.My.MySettings
            Get
                Return Global.TreMuriLibrariesManager.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
