Namespace Global.Syvoza.slDataLibrary

    ''' <summary>Classe de schéma des jeux de données : donne la connexion à la base du programme.</summary>
    Public Class DataClass

        Public ReadOnly Property ConnectionString As String
            Get
                Return Syvoza.slConnect.defs.gDBConfigMgr.cxString
            End Get
        End Property

    End Class

End Namespace
