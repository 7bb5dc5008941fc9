' Paramètres de slBase ajoutés à Settings.Designer.vb, lus dans le fichier de configuration du
' programme appelant (section applicationSettings/Syvoza.slBase.Settings).
Partial Friend NotInheritable Class Settings

    ''' <summary>Poste de travail de ce programme (dbo.poste.id).</summary>
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),
     Global.System.Configuration.DefaultSettingValueAttribute("1")>
    Public ReadOnly Property PosteId() As String
        Get
            Return CType(Me("PosteId"), String)
        End Get
    End Property

End Class

Namespace My
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Syvoza.slBase.Settings
            Get
                Return Global.Syvoza.slBase.Settings.Default
            End Get
        End Property
    End Module
End Namespace
