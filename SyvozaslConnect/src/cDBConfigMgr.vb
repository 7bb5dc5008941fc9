''' <summary>
''' Configuration de la base : chaîne de connexion tirée des paramètres du programme
''' (My.Settings.DetailConnectionString), utilisateur connecté, configuration du client.
''' </summary>
Public Class cDBConfigMgr

    Private _userId As String
    Private _userCx As String

    ''' <summary>Chaîne de connexion à la base Detail, telle que les paramètres la donnent.</summary>
    Public ReadOnly Property cxString As String
        Get
            Return My.Settings.DetailConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Identifiant (dbo.users.id) de l'utilisateur connecté, trouvé par la base d'après le login
    ''' de la chaîne de connexion ; relu quand la chaîne change.
    ''' </summary>
    Public ReadOnly Property userId As String
        Get
            Dim cx As String = cxString
            If _userId Is Nothing OrElse _userCx <> cx Then
                Using cn As New SqlConnection(cx), cmd As New SqlCommand("SELECT dbo.current_uid()", cn)
                    cn.Open()
                    Dim id As Object = cmd.ExecuteScalar()
                    If id Is Nothing OrElse IsDBNull(id) Then
                        Throw New InvalidOperationException("Utilisateur inconnu : " & New SqlConnectionStringBuilder(cx).UserID)
                    End If
                    _userId = CStr(id)
                    _userCx = cx
                End Using
            End If
            Return _userId
        End Get
    End Property

    ''' <summary>Ouvre la session au démarrage du programme : vérifie la connexion et trouve l'utilisateur.</summary>
    Public Sub Connect()
        _userId = Nothing
        Dim id As String = userId
    End Sub

#Region "Configuration du client"
    Public ReadOnly Property IsToto As Boolean
        Get
            Return My.Settings.IsToto
        End Get
    End Property

    Public ReadOnly Property IsDorleNex As Boolean
        Get
            Return My.Settings.IsDorleNex
        End Get
    End Property

    Public ReadOnly Property IsPriviRio As Boolean
        Get
            Return My.Settings.IsPriviRio
        End Get
    End Property
#End Region

End Class

Namespace defs
    Public Module ConnectDefs
        ''' <summary>Configuration de la base du programme.</summary>
        Public ReadOnly gDBConfigMgr As New cDBConfigMgr
    End Module
End Namespace
