Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' Paramètres propres au programme (section applicationSettings/Syvoza.Detail.My.MySettings de
    ''' son fichier de configuration) ; la connexion et le poste sont ceux de slConnect et slBase.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Partial Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>Code du compte d'envoi de SMS ; vide : pas d'abonnement.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public ReadOnly Property SMSCode() As String
            Get
                Return CType(Me("SMSCode"),String)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Syvoza.Detail.My.MySettings
            Get
                Return Global.Syvoza.Detail.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
