''' <summary>Requêtes paramétrées (@p0, @p1...) sur la base du programme.</summary>
Friend Module BaseDb

    Private Function Commande(ByVal cn As SqlConnection, ByVal sql As String, ByVal valeurs() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, cn)
        For i As Integer = 0 To valeurs.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(valeurs(i), DBNull.Value))
        Next
        cn.Open()
        Return cmd
    End Function

    ''' <summary>Valeurs de la première ligne rendue (DBNull devient Nothing), ou Nothing sans ligne.</summary>
    Friend Function Lire(ByVal sql As String, ByVal ParamArray valeurs() As Object) As Object()
        Using cn As New SqlConnection(gDBConfigMgr.cxString), cmd = Commande(cn, sql, valeurs), rd = cmd.ExecuteReader()
            If Not rd.Read() Then Return Nothing
            Dim ligne(rd.FieldCount - 1) As Object
            For i As Integer = 0 To rd.FieldCount - 1
                ligne(i) = If(rd.IsDBNull(i), Nothing, rd.GetValue(i))
            Next
            Return ligne
        End Using
    End Function

    ''' <summary>Nombre de lignes touchées.</summary>
    Friend Function Executer(ByVal sql As String, ByVal ParamArray valeurs() As Object) As Integer
        Using cn As New SqlConnection(gDBConfigMgr.cxString), cmd = Commande(cn, sql, valeurs)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

End Module
