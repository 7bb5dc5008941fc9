Imports Xunit
Imports Syvoza.Detail.dtStat
Imports Syvoza.Detail.dtStat.EStats

''' <summary>dcStatsDataContext as the statistics screens use it, on rows the tests insert.</summary>
Public Class StatsTests
    ''' <summary>An article with its model, category, colour, size and length, criteria, stock, purchases, sales and one order.</summary>
    Private Class Jeu
        ''' <summary>
        ''' Ids of the supplier, the two stores and the model, plus the article and its EAN; jour is
        ''' the base day of the purchases, sales and order.
        ''' </summary>
        Public idFourn, idMag1, idMag2, idMod As Integer
        Public idArt As Long
        Public ean As String
        Public jour As Date = New Date(2024, 3, 4)
    End Class

    ''' <summary>
    ''' The reference rows and the stock and statistics rows go in through SQL, the order through
    ''' the data context.
    ''' </summary>
    Private Shared Function NewJeu() As Jeu
        Dim j As New Jeu
        j.idFourn = NewFournMag(1, "Fourn")
        j.idMag1 = NewFournMag(2, "Mag A")
        j.idMag2 = NewFournMag(2, "Mag B")
        ' Each insert returns its new identity as int in the same batch.
        Dim idCat = CInt(Exec("INSERT INTO dbo.Categorie (nom, idTVA) VALUES ('Chaussures', 1); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idSCat = CInt(Exec("INSERT INTO dbo.SousCategorie (nom, idCat) VALUES ('Bottes', @p0); SELECT CAST(SCOPE_IDENTITY() AS int)", idCat))
        j.idMod = CInt(Exec("INSERT INTO dbo.Model (nom, idFourn, idSCat, reference, observations, imageFile) VALUES ('Botte', @p0, @p1, 'REF-1', 'cuir', 'botte.jpg'); SELECT CAST(SCOPE_IDENTITY() AS int)", j.idFourn, idSCat))
        Dim idCoul = CInt(Exec("INSERT INTO dbo.couleur (nom) VALUES ('Rouge'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idTail = CInt(Exec("INSERT INTO dbo.Taille (nom) VALUES ('42'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idLong = CInt(Exec("INSERT INTO dbo.Longueur (nom) VALUES ('L'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        ' The criteria are inserted as Hiver then Cuir, yet GetModCritNoms returns "Cuir, Hiver",
        ' so the names come back sorted rather than in insertion order.
        For Each crit In {"Hiver", "Cuir"}
            Dim idCrit = CInt(Exec("INSERT INTO dbo.Critere (nom) VALUES (@p0); SELECT CAST(SCOPE_IDENTITY() AS int)", crit))
            Exec("INSERT INTO dbo.Mod_Crit (idMod, idCrit) VALUES (@p0, @p1)", j.idMod, idCrit)
        Next
        ' Ticks modulo 10^13, padded to 13 digits, give an EAN that differs from one run to the
        ' next.
        j.ean = (DateTime.Now.Ticks Mod 10000000000000L).ToString("0000000000000")
        j.idArt = CLng(Exec("INSERT INTO dbo.Article (idMod, idCoul, idTail, idLong, codeB_EAN, dernierPA) VALUES (@p0, @p1, @p2, @p3, @p4, 12.5); SELECT CAST(SCOPE_IDENTITY() AS bigint)",
                            j.idMod, idCoul, idTail, idLong, j.ean))
        ' Stores A and B have different stock and prices, so per-store lookups can be told apart.
        Exec("INSERT INTO dbo.StockMag (idMag, idArt, quantite, prixAchatMoy, prixVente) VALUES (@p0, @p1, 5, 10, 20)", j.idMag1, j.idArt)
        Exec("INSERT INTO dbo.StockMag (idMag, idArt, quantite, prixAchatMoy, prixVente) VALUES (@p0, @p1, 2, 11, 21)", j.idMag2, j.idArt)
        ' Purchases of 3 on the base day and 1 the next day, both in store A.
        Exec("INSERT INTO dbo.StatAchat (idMag, idArt, idMod, date, quantite, prixAchat, prixVente) VALUES (@p0, @p1, @p2, @p3, 3, 10, 20)", j.idMag1, j.idArt, j.idMod, j.jour)
        Exec("INSERT INTO dbo.StatAchat (idMag, idArt, idMod, date, quantite, prixAchat, prixVente) VALUES (@p0, @p1, @p2, @p3, 1, 10, 20)", j.idMag1, j.idArt, j.idMod, j.jour.AddDays(1))
        ' Sales of 2 in store A and 1 in store B at 21.
        Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente, idVendeur) VALUES (@p0, @p1, @p2, @p3, '0930', 2, 10, 20, 7)", j.idMag1, j.idArt, j.idMod, j.jour)
        Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente, idVendeur) VALUES (@p0, @p1, @p2, @p3, '1415', 1, 11, 21, NULL)", j.idMag2, j.idArt, j.idMod, j.jour)
        ' The order goes in through LINQ: the line is attached to the order, which fills idCom.
        Using dc As New dcStatsDataContext(Cx)
            Dim c As New Commande With {.idFourn = j.idFourn, .idMag = j.idMag1, .dateCom = j.jour}
            ' The order of 6 leaves 4 to come.
            c.LigneComs.Add(New LigneCom With {.idArt = j.idArt, .quantiteCom = 6, .quantiteRest = 4, .prixAchat = 10, .prixVente = 20})
            dc.Commandes.InsertOnSubmit(c)
            dc.SubmitChanges()
            Assert.True(c.id > 0)
            Assert.Equal(c.id, c.LigneComs(0).idCom)
        End Using
        Return j
    End Function

    ''' <summary>frmStartArticleConsult: one row per store holding the article, with purchases, sales and ordered rest.</summary>
    <Fact>
    Public Sub ArticleConsult_StockAchatsVentesCommandes()
        Dim j = NewJeu()
        Dim idArt = j.idArt
        ' The queries bound the dates by fin plus one day.
        Dim debut = j.jour, fin = j.jour.AddDays(1)
        Using dc As New dcStatsDataContext(Cx)
            With dc
                Dim dernierPA As Decimal = .Articles.Where(Function(a) a.id = idArt).Select(Function(a) a.dernierPA).First
                Assert.Equal(12.5D, dernierPA)
                Dim myQuery = (From s In .StockMags
                               Join f In .FournMags On s.idMag Equals f.id
                               Where s.idArt = idArt
                               Select f.id, f.raison_sociale, s.quantite).ToList
                Assert.Equal(2, myQuery.Count)
                Assert.Equal(5D, myQuery.Single(Function(x) x.id = j.idMag1).quantite)
                Assert.StartsWith("Mag A", myQuery.Single(Function(x) x.id = j.idMag1).raison_sociale)
                Dim prix = (From s In .StockMags Where s.idArt = idArt Select s.idMag, s.prixVente).ToDictionary(Function(x) x.idMag, Function(y) y.prixVente)
                Assert.Equal(21D, prix(j.idMag2))
                ' Store A: 3+1 = 4 bought, purchase value 3×10 + 1×10 = 40, sale value 80.
                Dim achats = (From s In .StatAchats Where s.idArt = idArt And s.date >= debut And s.date <= fin.AddDays(1)
                              Group s By idMag = s.idMag Into qtt = Sum(s.quantite), pa = Sum(s.prixAchat * s.quantite), pv = Sum(s.prixVente * s.quantite)).
                              ToDictionary(Function(x) x.idMag, Function(y) New With {y.qtt, y.pa, y.pv})
                Assert.Equal(4D, achats(j.idMag1).qtt)
                Assert.Equal(40D, achats(j.idMag1).pa)
                Assert.Equal(80D, achats(j.idMag1).pv)
                Dim ventes = (From s In .StatVentes Where s.idArt = idArt And s.date >= debut And s.date <= fin.AddDays(1)
                              Group s By idMag = s.idMag Into qtt = Sum(s.quantite), pa = Sum(s.prixAchat * s.quantite), pv = Sum(s.prixVente * s.quantite)).
                              ToDictionary(Function(x) x.idMag, Function(y) New With {y.qtt, y.pa, y.pv})
                Assert.Equal(2D, ventes(j.idMag1).qtt)
                Assert.Equal(21D, ventes(j.idMag2).pv)
                ' Only orders to suppliers (type 1) count; store A's rest is 4, and store B, with
                ' no order, has no key.
                Dim rest = (From c In .Commandes Join lc In .LigneComs On c.id Equals lc.idCom
                            Join f In .FournMags On c.idFourn Equals f.id
                            Where f.type = 1 And lc.idArt = idArt And c.dateCom >= debut And c.dateCom <= fin.AddDays(1)
                            Group By idMag = c.idMag Into qttRest = Sum(lc.quantiteRest)).ToDictionary(Function(x) x.idMag, Function(y) y.qttRest)
                Assert.Equal(4D, rest(j.idMag1))
                Assert.False(rest.ContainsKey(j.idMag2))
            End With
        End Using
    End Sub

    ''' <summary>The mapped functions: stock, article description, criteria names, last delivery, last order.</summary>
    <Fact>
    Public Sub FonctionsMappees()
        Dim j = NewJeu()
        Using dc As New dcStatsDataContext(Cx)
            Dim qtt, pa, pv As Decimal?
            ' GetStockArt returns 0 and fills quantity, P.A. and P.V. for a store holding the
            ' article.
            Assert.Equal(0, dc.GetStockArt(j.idArt, j.idMag2, qtt, pa, pv))
            Assert.Equal(2D, qtt.Value)
            Assert.Equal(11D, pa.Value)
            Assert.Equal(21D, pv.Value)
            ' For an id without a stock row it returns -1 and the quantity comes back as 0.
            Assert.Equal(-1, dc.GetStockArt(j.idArt, j.idFourn, qtt, pa, pv))
            Assert.Equal(0D, qtt.Value)

            Dim idArt As Long? = j.idArt
            Dim ean As String = "", nomFourn As String = Nothing, nomMod As String = Nothing, nomSCat As String = Nothing
            Dim nomCat As String = Nothing, couleur As String = Nothing, taille As String = Nothing, longueur As String = Nothing
            Assert.Equal(0, dc.GetArtGeneralInfo(idArt, ean, nomFourn, nomMod, nomSCat, nomCat, couleur, taille, longueur))
            Assert.Equal(j.ean, ean)
            Assert.StartsWith("Fourn", nomFourn)
            Assert.Equal({"Botte", "Bottes", "Chaussures", "Rouge", "42", "L"}, {nomMod, nomSCat, nomCat, couleur, taille, longueur})
            idArt = 0 : ean = j.ean
            ' With idArt 0 the article is found by its EAN, and its id is written back.
            Assert.Equal(0, dc.GetArtGeneralInfo(idArt, ean, nomFourn, nomMod, nomSCat, nomCat, couleur, taille, longueur))
            Assert.Equal(j.idArt, idArt.Value)
            idArt = -5 : ean = "0"
            ' Neither the id nor the EAN matches: -1 is returned and idArt is set to -1.
            Assert.Equal(-1, dc.GetArtGeneralInfo(idArt, ean, nomFourn, nomMod, nomSCat, nomCat, couleur, taille, longueur))
            Assert.Equal(-1L, idArt.Value)

            Assert.Equal("Cuir, Hiver", dc.GetModCritNoms(j.idMod))
            Dim idMod = j.idMod
            ' The mapped function also works inside a query on Model.
            Assert.Equal("Cuir, Hiver", dc.Model.Where(Function(m) m.id = idMod).Select(Function(m) dc.GetModCritNoms(m.id)).Single())

            ' The last delivery is the day-after purchase of 1 in store A; store B has no
            ' purchase, so no row.
            Dim livr = dc.LastLivrArt(j.idArt, j.idMag1).Single()
            Assert.Equal(j.jour.AddDays(1), livr.LastDateLivr.Value)
            Assert.Equal(1D, livr.LastQttLivr.Value)
            Assert.Empty(dc.LastLivrArt(j.idArt, j.idMag2).ToList())
            ' The last order is the base-day order of 6.
            Dim com = dc.LastComArt(j.idArt, j.idMag1).Single()
            Assert.Equal(j.jour, com.LastDateCom.Value)
            Assert.Equal(6D, com.LastQttCom.Value)
        End Using
    End Sub
End Class
