Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>The TITS database, used when no Tits.ini sits beside Gvvb.exe.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property TitsPath() As String
            Get
                Return CType(Me("TitsPath"), String)
            End Get
            Set(ByVal value As String)
                Me("TitsPath") = value
            End Set
        End Property

        ''' <summary>Name of the favourites XML in Application.UserAppDataPath. Application scope, as
        ''' Access2007 below: Mono's Save writes the user settings still at their defaults empty.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Favorites.xml")> _
        Public ReadOnly Property FavoritesFile() As String
            Get
                Return CType(Me("FavoritesFile"), String)
            End Get
        End Property

        ''' <summary>"Do not show again" of DialogUseTits.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property NotShowUseTits() As Boolean
            Get
                Return CType(Me("NotShowUseTits"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("NotShowUseTits") = value
            End Set
        End Property

        ''' <summary>The TITS database is an Access 2007 file (ACE provider), else Jet.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public ReadOnly Property Access2007() As Boolean
            Get
                Return CType(Me("Access2007"), Boolean)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Gvvb.My.MySettings
            Get
                Return Global.Gvvb.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
