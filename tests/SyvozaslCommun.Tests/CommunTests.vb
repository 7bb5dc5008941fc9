Imports System.Globalization
Imports C1.Win.C1FlexGrid

' Règles de slCommun, à travers le remplaçant SQL Server (stubs/SqlServer/start) et la base db/.
Public Class CommunTests

    ''' <summary>
    ''' Shared settings object whose DetailConnectionString decides which login the code under test
    ''' connects with, so Sous2 changes the user simply by rewriting it.
    ''' </summary>
    Private Shared ReadOnly Parametres As Global.Syvoza.slConnect.My.MySettings = Global.Syvoza.slConnect.My.MySettings.Default

    ''' <summary>Exécute sql sous le login donné (syvoza si Nothing), rend la première ligne.</summary>
    Private Shared Function Lire(ByVal login As String, ByVal sql As String, ByVal ParamArray p() As Object) As Object()
        ' Starts from the current program connection string, so with login Nothing the query runs
        ' under whatever user the settings hold at that moment.
        Dim cx = New SqlConnectionStringBuilder(Parametres.DetailConnectionString)
        ' Both assignments sit on the single-line If, so user ID and password are replaced
        ' together, each with the login text, e.g. "syvoza2"/"syvoza2".
        If login IsNot Nothing Then cx.UserID = login : cx.Password = login
        Using cn As New SqlConnection(cx.ConnectionString), cmd As New SqlCommand(sql, cn)
            ' Parameters are named by position: the first extra argument becomes @p0, the next
            ' @p1; the tests here put their values straight into the SQL instead.
            For i As Integer = 0 To p.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, p(i))
            Next
            cn.Open()
            Using rd = cmd.ExecuteReader()
                ' A batch with no result set, such as the DELETE/INSERT calls, also gives Nothing
                ' here, so those calls are used only for their effect; callers that index (0) use
                ' COUNT or MIN queries, which always return a row.
                If Not rd.Read() Then Return Nothing
                ' One slot per column, filled in column order by GetValues, with DBNull for SQL
                ' NULL.
                Dim l(rd.FieldCount - 1) As Object
                rd.GetValues(l)
                Return l
            End Using
        End Using
    End Function

    ''' <summary>Fait agir le code sous le login syvoza2.</summary>
    Private Shared Sub Sous2(ByVal action As Action)
        ' The exact original string is kept so the Finally puts it back even when action throws,
        ' and later code runs as the default user again.
        Dim origine As String = Parametres.DetailConnectionString
        Parametres("DetailConnectionString") = New SqlConnectionStringBuilder(origine) With {.UserID = "syvoza2", .Password = "syvoza2"}.ConnectionString
        Try
            action()
        Finally
            Parametres("DetailConnectionString") = origine
        End Try
    End Sub

    <Fact>
    Public Sub PlageEnregistreeEstCelleQueLaVueVoitPourSonUtilisateur()
        Using uc As New ucDateRange
            ' The end carries 18:30, yet the stored datefin checked below is the bare date
            ' 31/03/2024; the 31-day range counts as 4 weeks.
            uc.InitValues(New Date(2024, 3, 1), New Date(2024, 3, 31, 18, 30, 0))
            uc.Store()
            Assert.Equal("01/03/2024", uc.StartDateStr)
            Assert.Equal(4, uc.NbrSem)
        End Using
        ' The same SELECT without a WHERE returns March 2024 for the default login and 2023 for
        ' syvoza2, so dbo.userdaterange shows each connected user only their own range.
        Sous2(Sub() Utils.StoreDateRange(New Date(2023, 1, 1), New Date(2023, 12, 31)))
        Dim r1 = Lire(Nothing, "SELECT datedebut, datefin FROM dbo.userdaterange")
        Dim r2 = Lire("syvoza2", "SELECT datedebut, datefin FROM dbo.userdaterange")
        Assert.Equal({New Date(2024, 3, 1), New Date(2024, 3, 31)}, r1.Cast(Of Date).ToArray())
        Assert.Equal({New Date(2023, 1, 1), New Date(2023, 12, 31)}, r2.Cast(Of Date).ToArray())
        ' Une nouvelle plage remplace l'ancienne.
        Utils.StoreDateRange(New Date(2024, 5, 1), New Date(2024, 5, 2))
        Assert.Equal(New Date(2024, 5, 2), CDate(Lire(Nothing, "SELECT datefin FROM dbo.userdaterange")(0)))
        ' After a second store, uid 1 still has exactly one dbo.filterdate row, so a new range
        ' replaces the old one instead of adding to it.
        Assert.Equal(1, CInt(Lire(Nothing, "SELECT COUNT(*) FROM dbo.filterdate WHERE uid = 1")(0)))
    End Sub

    <Fact>
    Public Sub ChoixDesMagasinsEstCeQueFilterMagContient()
        ' Ids 9101 to 9103 belong to this test only; the same batch runs before and in the
        ' Finally, so a run that failed earlier starts clean.
        Const sqlMags As String = "DELETE FROM dbo.magview WHERE idmag BETWEEN 9101 AND 9103; DELETE FROM dbo.fournmag WHERE id BETWEEN 9101 AND 9103"
        Lire(Nothing, sqlMags)
        ' Three stores of type 2 made visible to poste 1; their names feed the Title checked
        ' later.
        Lire(Nothing, "INSERT INTO dbo.fournmag (id, type, raison_sociale, initiales) VALUES (9101, 2, 'Mag A', 'A'), (9102, 2, 'Mag B', 'B'), (9103, 2, 'Mag C', 'C');" &
                      "INSERT INTO dbo.magview (idmag, idposte) VALUES (9101, 1), (9102, 1), (9103, 1)")
        Try
            ' Refresh rereads the database so the new stores appear; Superset tolerates other
            ' stores already in the base.
            gMagSelector.Refresh()
            Dim tous = gMagSelector.ElemIdList
            Assert.Superset(New HashSet(Of Integer)({1, 9101, 9102, 9103}), New HashSet(Of Integer)(tous))
            ' The ids are given out of order, yet the base rows, SelectedElemListOfInt and Title
            ' all come back in ascending order 9101, 9103.
            gMagSelector.SetSelection({9103, 9101})
            ' One row holding COUNT, MIN and MAX, {2, 9101, 9103}, shows that exactly the two
            ' chosen ids were written for uid 1.
            Dim enBase = Lire(Nothing, "SELECT COUNT(*), MIN(id), MAX(id) FROM dbo.filtermag WHERE uid = 1")
            Assert.Equal({2, 9101, 9103}, enBase.Select(Function(x) CInt(x)).ToArray())
            Assert.Equal({9101, 9103}, gMagSelector.SelectedElemListOfInt.ToArray())
            Assert.Equal("Mag A, Mag C", gMagSelector.Title)
            Assert.False(gMagSelector.AllElemSelected)
            ' Le choix enregistré est relu ; un choix unique le remplace.
            gMagSelector.Refresh()
            Assert.Equal(2, gMagSelector.SelectedElemCount)
            ' Save keeps the two-store choice, MonoSelection overwrites the stored set with 9102
            ' alone, and Restore writes the saved pair back, giving a count of 2 again.
            gMagSelector.SaveMagSelection()
            gMagSelector.MonoSelection = 9102
            Assert.Equal("9102", Lire(Nothing, "SELECT MIN(id) FROM dbo.filtermag WHERE uid = 1")(0).ToString())
            gMagSelector.RestoreMagSelection()
            Assert.Equal(2, CInt(Lire(Nothing, "SELECT COUNT(*) FROM dbo.filtermag WHERE uid = 1")(0)))
        Finally
            ' Selects every store below 9101, meaning all the stores not created by this test, so
            ' once they are deleted and the list is refreshed, everything is selected again.
            gMagSelector.SetSelection(gMagSelector.ElemIdList.Where(Function(id) id < 9101))
            Lire(Nothing, sqlMags)
            gMagSelector.Refresh()
        End Try
        Assert.True(gMagSelector.AllElemSelected)
    End Sub

    <Fact>
    Public Sub TypesDeColonneFormatentCommeLesEcrans()
        ' Display strings depend on the thread culture, which is saved here and restored in the
        ' Finally; fr-FR gives comma decimals and space thousands.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Dim cols As New List(Of cGridColDesc) From {
                New cGridColDesc("Montant", cGridColDesc.gridColType.S, 2),
                New cGridColDesc("%", cGridColDesc.gridColType.xTypePct),
                New cGridColDesc("Coef", cGridColDesc.gridColType.Pourcent),
                New cGridColDesc("Date", cGridColDesc.gridColType.D),
                New cGridColDesc("Nbr", cGridColDesc.gridColType.TypeString),
                New cGridColDesc("Qte", cGridColDesc.gridColType.Q),
                New cGridColDesc("idMod", cGridColDesc.gridColType.keyType),
                New cGridColDesc("Sel", cGridColDesc.gridColType.checkBox, cGridColDesc.CellEditStyleType.Combo),
                New cGridColDesc("Sem.", GetType(Double), "#,#0.0", 1)}
            Using g As New C1FlexGrid
                g.Cols.Count = cols.Count
                g.Rows.Count = 3
                g.Rows.Fixed = 1
                For c As Integer = 0 To cols.Count - 1
                    cols(c).Apply(g.Cols(c))
                Next
                ' One value per column: 1234.5 in the two-decimal S column shows "1 234,50", 0.25
                ' as xTypePct shows "25,0 %", and 3.25 with "#,#0.0" shows "3,3".
                Dim vals() As Object = {1234.5, 0.25, 2, New Date(2024, 12, 31), 1234, 2.5D, 7, True, 3.25}
                For c As Integer = 0 To vals.Length - 1
                    g(1, c) = vals(c)
                Next
                ' Decimal 3 in the Q column shows "3", while 2.5D shows "2,5", so that format
                ' drops trailing zeros.
                g(2, 5) = 3D
                ' The fr-FR group separator may be a no-break (160) or narrow no-break (8239)
                ' space; both become plain spaces so the expected strings can use ordinary ones.
                Dim vu = Function(r As Integer, c As Integer) g.GetDataDisplay(r, c).Replace(ChrW(160), " ").Replace(ChrW(8239), " ")
                ' Le symbole % est celui de la culture (Mono donne pour fr-FR le signe arabe ٪).
                Assert.Equal({"1 234,50", "25,0 " & CultureInfo.CurrentCulture.NumberFormat.PercentSymbol, "2,00", "31/12/2024", "1 234", "2,5", "7", "True", "3,3"},
                             Enumerable.Range(0, vals.Length).Select(Function(c) vu(1, c)).ToArray())
                Assert.Equal("3", vu(2, 5))
                Assert.Equal("Montant", g(0, 0))
            End Using
            Assert.True(cols(0).IsTotal)
            ' The keyType column and the Double column built with a trailing 1 are hidden; the
            ' checkBox column given the Combo edit style is editable.
            Assert.False(cols(6).Visible)
            Assert.False(cols(8).Visible)
            Assert.True(cols(7).AllowEditing)
            ' Les écrits d'un même sens partagent leur valeur (et leur format).
            Assert.Equal(cGridColDesc.gridColType.money, cGridColDesc.gridColType.eColE2)
            Assert.Equal(TypeStatEnum.MIXTE_ACHAT, TypeStatEnum.AchatsVentes)
            Assert.Equal(GCFilterMode.tousLesCommandes, GCFilterMode.All_mode)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' Halves round up outside the fr-FR block: 1.005 gives 1.01 and 2.345 gives 2.35.
        Assert.Equal(1.01, CV.CMoney(1.005))
        Assert.Equal(2.35, Global.Syvoza.slCommun.CV.CMoney(2.345))
    End Sub

End Class
