Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' Paramètres de connexion, lus dans le fichier de configuration du programme appelant
    ''' (section applicationSettings/Syvoza.slConnect.My.MySettings), valeurs par défaut sinon.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1,14333;Initial Catalog=Detail;User ID=syvoza;Password=syvoza")>
        Public ReadOnly Property DetailConnectionString() As String
            Get
                Return CType(Me("DetailConnectionString"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public ReadOnly Property IsToto() As Boolean
            Get
                Return CType(Me("IsToto"), Boolean)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public ReadOnly Property IsDorleNex() As Boolean
            Get
                Return CType(Me("IsDorleNex"), Boolean)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public ReadOnly Property IsPriviRio() As Boolean
            Get
                Return CType(Me("IsPriviRio"), Boolean)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Syvoza.slConnect.My.MySettings
            Get
                Return Global.Syvoza.slConnect.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
