' Règles de slConnect, à travers le remplaçant SQL Server (stubs/SqlServer/start) et la base db/.
Public Class ConnectTests

    ''' <summary>
    ''' gDBConfigMgr follows this settings object, so rewriting DetailConnectionString changes
    ''' cxString, DataClass.ConnectionString and userId together.
    ''' </summary>
    Private Shared ReadOnly Parametres As Global.Syvoza.slConnect.My.MySettings = Global.Syvoza.slConnect.My.MySettings.Default

    <Fact>
    Public Sub ChaineEtUtilisateurSuiventLesParametres()
        ' The original string is restored in the Finally, and the last assertion checks that
        ' userId is back to "1".
        Dim origine As String = Parametres.DetailConnectionString
        Dim cx2 As String = New SqlConnectionStringBuilder(origine) With {.UserID = "syvoza2", .Password = "syvoza2"}.ConnectionString
        Try
            Assert.Equal("1", gDBConfigMgr.userId)
            Parametres("DetailConnectionString") = cx2
            Assert.Equal(cx2, gDBConfigMgr.cxString)
            Assert.Equal(cx2, New Global.Syvoza.slDataLibrary.DataClass().ConnectionString)
            ' In the test base, syvoza maps to user id "1" and syvoza2 to "2".
            Assert.Equal("2", gDBConfigMgr.userId)
        Finally
            Parametres("DetailConnectionString") = origine
        End Try
        Assert.Equal("1", gDBConfigMgr.userId)
    End Sub

    <Fact>
    Public Sub ProcedureRendSortiesEtCodeRetour()
        ' The value exceeds the Int32 range; the row is deleted and reinserted so the procedure
        ' reads known values: 12.5, 3.25 and 9.9.
        Const idArt As Long = 990000000001
        Using cn As New SqlConnection(gDBConfigMgr.cxString), cmd As New SqlCommand(
            "DELETE FROM dbo.stockmag WHERE idart = @a; INSERT INTO dbo.stockmag (idmag, idart, quantite, prixachatmoy, prixvente) VALUES (1, @a, 12.5, 3.25, 9.9)", cn)
            cmd.Parameters.AddWithValue("@a", idArt)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Using p As New cProcExec("GetStockArt")
            p.AddParam("idArt", idArt)
            p.AddParam("idMag", 1)
            ' Each output parameter is seeded with decimal 0, which sets its type before Exec
            ' fills it.
            p.AddParam("qtt", 0D, ParameterDirection.Output)
            p.AddParam("PA", 0D, ParameterDirection.Output)
            p.AddParam("PV", 0D, ParameterDirection.Output)
            p.Exec()
            Assert.Equal(12.5D, p.DecParamValue("qtt"))
            Assert.Equal(3.25, p.DblParamValue("PA"))
            Assert.Equal(9.9D, p.DecParamValue("PV"))
            Assert.Equal(0, p.ReturnValue)
            ' idArt + 1 has no stock row, so the procedure returns -1 and qtt reads 0.
            p.ChangeParamValue("idArt", idArt + 1)
            p.Exec()
            Assert.Equal(-1, p.ReturnValue)
            Assert.Equal(0, p.IntParamValue("qtt"))
        End Using
    End Sub

End Class
