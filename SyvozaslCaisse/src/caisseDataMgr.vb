Namespace defs

    Public Module CaisseDefs
        ''' <summary>Données de la caisse lues en base.</summary>
        Public ReadOnly caisseDataMgr As New cCaisseDataMgr
    End Module

    ''' <summary>
    ''' Données que la caisse garde en mémoire : les bons de mairie de son magasin dont il reste un
    ''' montant. RefreshDataFromDB les relit, par exemple après l'enregistrement d'un bon.
    ''' </summary>
    Public Class cCaisseDataMgr

        Public ReadOnly Property BonsMairie As New DataTable

        Public Sub RefreshDataFromDB()
            Using cn As New SqlConnection(gDBConfigMgr.cxString),
                  cmd As New SqlCommand("SELECT id, numero, idclientmairie, nomclient, montantrestant, avoirs FROM dbo.bonmairie WHERE idmag = @p0 AND montantrestant > 0 ORDER BY numero", cn)
                cmd.Parameters.AddWithValue("@p0", Syvoza.slBase.defs.MyPoste.IdMag)
                cn.Open()
                Using rd = cmd.ExecuteReader()
                    BonsMairie.Clear()
                    BonsMairie.Load(rd)
                End Using
            End Using
        End Sub

    End Class

End Namespace
