Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.Detail.dtStat

''' <summary>frmHitParade (frmFilterHitP, frmStatHitPDetail, comparison print) opened as the main menu opens it.</summary>
Public Class HitParadeTests

#Region "Driving the forms"
    ''' <summary>Shows frm by show (the menu's call), runs act once it is shown, then closes it.</summary>
    Friend Shared Sub Ouvre(frm As Form, show As Func(Of DialogResult), act As Action)
        Dim err As Exception = Nothing
        AddHandler frm.Shown, Sub()
            Try
                act()
            Catch ex As Exception
                err = ex
            End Try
            frm.Close()
        End Sub
        Using frm
            show()
        End Using
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ''' <summary>The next form of type T that opens goes to h, then is closed (Mono's print preview, without printer, says so in a message box: closed).</summary>
    Friend Shared Sub Quand(Of T As Form)(h As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}, vu As T = Nothing
        AddHandler tm.Tick, Sub()
            Dim b = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
            If b IsNot Nothing Then b.Close() : Return
            If vu Is Nothing Then
                vu = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                If vu IsNot Nothing Then h(vu)
            End If
            If vu Is Nothing Then Return
            If vu.Visible Then vu.Close() Else tm.Dispose()
        End Sub
        tm.Start()
    End Sub

    Friend Shared Function Ctl(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Friend Shared Sub Clic(f As Control, name As String)
        Ctl(Of Button)(f, name).PerformClick()
    End Sub

    Friend Shared Sub Periode(f As Control, name As String, d1 As Date, d2 As Date)
        Ctl(Of ucDateRange)(f, name).InitValues(d1, d2)
    End Sub

    ''' <summary>Rows of grid g from row r0, cells as displayed (Mono's fr-FR percent sign read as %).</summary>
    Friend Shared Function Rangs(g As C1FlexGrid, r0 As Integer, cols As IEnumerable(Of Integer)) As List(Of String)
        Return Enumerable.Range(r0, g.Rows.Count - r0).Select(Function(r) String.Join("|", cols.Select(Function(c) g.GetDataDisplay(r, c).Replace("٪", "%")))).ToList()
    End Function

    ''' <summary>The result grid's rows after its headers.</summary>
    Friend Shared Function Lignes(f As Control, ParamArray cols() As Integer) As List(Of String)
        Dim g = Ctl(Of C1FlexGrid)(f, "fgResult")
        Return Rangs(g, g.Rows.Fixed, cols)
    End Function

    ''' <summary>A double-click on the result grid's row r (the path of a mouse double-click).</summary>
    Friend Shared Sub Zoom(f As Form, r As Integer)
        Ctl(Of C1FlexGrid)(f, "fgResult").Select(r, 1)
        f.GetType().GetMethod("DoubleClickGrid", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {r, 1})
    End Sub

    Friend Shared Function Id(sql As String, ParamArray values() As Object) As Integer
        Return CInt(Exec(sql & "; SELECT CAST(SCOPE_IDENTITY() AS int)", values))
    End Function

    ''' <summary>Two new stores (initials M0, M1) seen by poste 1, chosen as the user's store selection.</summary>
    Friend Shared Function Magasins() As Integer()
        Dim m = {NewFournMag(2, "HP Mag A"), NewFournMag(2, "HP Mag B")}
        For i = 0 To 1
            Exec("UPDATE dbo.FournMag SET initiales = @p1 WHERE id = @p0; INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1)", m(i), "M" & i)
        Next
        gMagSelector.Refresh()
        gMagSelector.SetSelection(m)
        Return m
    End Function

    ''' <summary>A sale (table = StatVente) or purchase (StatAchat) of the article.</summary>
    Friend Shared Function Vente(mag As Integer, art As Long, jour As Date, q As Decimal, pa As Decimal, pv As Decimal, Optional table As String = "StatVente") As Integer
        Return Exec("INSERT INTO dbo." & table & " (idMag, idArt, idMod, date, quantite, prixAchat, prixVente" & If(table = "StatVente", ", heure) ", ") ") &
            "SELECT @p0, id, idMod, @p2, @p3, @p4, @p5" & If(table = "StatVente", ", '1000'", "") & " FROM dbo.Article WHERE id = @p1", mag, art, jour, q, pa, pv)
    End Function
#End Region

    ''' <summary>
    ''' Models A and B (supplier 1, sub-category 1, B with a criterion) and C (supplier 2,
    ''' sub-category 2); A in red (store M0) and blue (M1). Sold in March: A 6 + 4 at 8/20,
    ''' B 5 at 12/30, C 2 at 20/50; A 100 more in April. Stock A 8 + 2, B 5. Still to deliver
    ''' for A: 6 from the supplier (ordered 10/03, due 20/04), 3 on an internal order (12/03, due 25/03).
    ''' </summary>
    Private Class Jeu
        Public m As Integer(), f2, sc2, crit As Integer
        Public art As New Dictionary(Of String, Long)
    End Class

    Private Shared Function NewJeu() As Jeu
        Dim j As New Jeu With {.m = Magasins()}, m = j.m
        Dim f1 = NewFournMag(1, "HP Fourn 1")
        j.f2 = NewFournMag(1, "HP Fourn 2")
        Dim cat = Id("INSERT INTO dbo.Categorie (nom, idTVA) VALUES ('HP Cat', 1)")
        Dim sc1 = Id("INSERT INTO dbo.SousCategorie (nom, idCat) VALUES ('HP SCat 1', @p0)", cat)
        j.sc2 = Id("INSERT INTO dbo.SousCategorie (nom, idCat) VALUES ('HP SCat 2', @p0)", cat)
        j.crit = Id("INSERT INTO dbo.Critere (nom) VALUES ('HP Crit')")
        Dim coul = {"Rouge", "Bleu"}.ToDictionary(Function(c) c(0), Function(c) Id("INSERT INTO dbo.Couleur (nom) VALUES (@p0)", c))
        Dim mods = {"A", "B", "C"}.ToDictionary(Function(x) x(0), Function(x) Id("INSERT INTO dbo.Model (nom, idFourn, idSCat) VALUES (@p0, @p1, @p2)", "Mod " & x, If(x = "C", j.f2, f1), If(x = "C", j.sc2, sc1)))
        Exec("INSERT INTO dbo.Mod_Crit (idMod, idCrit) VALUES (@p0, @p1)", mods("B"c), j.crit)
        For Each x In {"AR", "AB", "BR", "CR"}
            j.art(x) = Id("INSERT INTO dbo.Article (idMod, idCoul) VALUES (@p0, @p1)", mods(x(0)), coul(If(x(1) = "R"c, "R"c, "B"c)))
        Next
        For Each v In {(0, "AR", #3/4/2024#, 6, 8, 20), (1, "AB", #3/5/2024#, 4, 8, 20), (0, "BR", #3/11/2024#, 5, 12, 30), (0, "CR", #3/20/2024#, 2, 20, 50), (0, "AR", #4/15/2024#, 100, 8, 20)}
            Vente(m(v.Item1), j.art(v.Item2), v.Item3, v.Item4, v.Item5, v.Item6)
        Next
        For Each s In {(m(0), "AR", 8), (m(1), "AB", 2), (m(0), "BR", 5)}
            Exec("INSERT INTO dbo.StockMag (idMag, idArt, quantite) VALUES (@p0, @p1, @p2)", s.Item1, j.art(s.Item2), s.Item3)
        Next
        For Each c In {(f1, m(0), #3/10/2024#, "AR", 6, #4/20/2024#), (m(0), m(1), #3/12/2024#, "AB", 3, #3/25/2024#)}
            Dim com = Id("INSERT INTO dbo.Commande (idFourn, idMag, dateCom, dateLivraison) VALUES (@p0, @p1, @p2, @p3)", c.Item1, c.Item2, c.Item3, c.Item6)
            Exec("INSERT INTO dbo.LigneCom (idCom, idArt, quantiteCom, quantiteRest, prixAchat, prixVente) VALUES (@p0, @p1, 10, @p2, 8, 20)", com, j.art(c.Item4), c.Item5)
        Next
        Return j
    End Function

    ''' <summary>The sales hit parade as the menu opens it, with the order options (saved per user) cleared.</summary>
    Private Shared Sub OuvreVentes(act As Action(Of Form))
        Dim f As New frmHitParade
        Ouvre(f, Function() f.ShowDialog(TypeStatEnum.vente),
            Sub()
                Ctl(Of CheckBox)(f, "chkLivr").Checked = False
                Ctl(Of CheckBox)(f, "chkExclureLesCommandesGC").Checked = False
                Ctl(Of ucGCFilter)(f, "UcGCFilter1").SelectedMode = GCFilterMode.tousLesCommandes
                act(f)
            End Sub)
    End Sub

    ''' <summary>Searches March 1-28 (4 weeks), orders of March.</summary>
    Private Shared Sub Cherche(f As Form)
        Periode(f, "ucDateSel", #3/1/2024#, #3/28/2024#)
        Periode(f, "UcDateRangeStockLivr", #3/1/2024#, #3/31/2024#)
        Clic(f, "btSearch")
    End Sub

    ''' <summary>The filter dialog (btFilter) gets top n (0: all) and the supplier, sub-category (with its category) and criterion.</summary>
    Private Shared Sub Filtre(f As Form, topn As Integer, Optional fourn As Integer = 0, Optional scat As Integer = 0, Optional crit As Integer = 0)
        Quand(Of frmFilterHitP)(Sub(d)
            Ctl(Of RadioButton)(d, If(topn = 0, "rbAfficherTout", "rbTopn")).Checked = True
            If topn > 0 Then Ctl(Of C1.Win.C1Input.C1TextBox)(d, "tbTopn").Value = topn
            Ctl(Of ComboBox)(d, "cbFourn").SelectedValue = fourn
            Ctl(Of ComboBox)(d, "cbCrit").SelectedValue = crit
            Ctl(Of ComboBox)(d, "cbCat").SelectedValue = If(scat = 0, 0, CInt(Exec("SELECT idCat FROM dbo.SousCategorie WHERE id = @p0", scat)))
            Ctl(Of ComboBox)(d, "cbSCat").SelectedValue = scat
            Clic(d, "btOK")
        End Sub)
        Clic(f, "btFilter")
    End Sub

    ''' <summary>The zoom of row r: frmStatHitPDetail's grid, then its model, rank and title.</summary>
    Private Shared Function Detail(f As Form, r As Integer) As List(Of String)
        Dim l As List(Of String) = Nothing
        Quand(Of frmStatHitPDetail)(Sub(d)
            Dim g = Ctl(Of C1FlexGrid)(d, "fgStat")
            l = Rangs(g, 0, Enumerable.Range(0, g.Cols.Count))
            l.Add(Ctl(Of Label)(d, "lblMod").Text & "|" & Ctl(Of Label)(d, "lblClass").Text & "|" & d.Text)
        End Sub)
        Zoom(f, r)
        Return l
    End Function

    <Fact>
    Public Sub Ventes_TopN_StockALivrer_Totaux()
        NewJeu()
        OuvreVentes(Sub(f)
            Filtre(f, 2)
            Cherche(f)
            ' rank | model | colour | stock | to deliver | sold | % qtt | weeks | total | % total | markup | net margin | PVM | penetration
            Assert.Equal({"|||15|9|15|88,2 %||350,00|77,8 %|2,50|52,0 %|23,33|50,0 %",
                "1|Mod A||10|9|10|58,8 %|7,6|200,00|44,4 %|2,50|52,0 %|20,00|50,0 %",
                "2|Mod B||5|0|5|29,4 %|4,0|150,00|33,3 %|2,50|52,0 %|30,00|50,0 %"}, Lignes(f, 0, 4, 5, 6, 7, 8, 9, 10, 11, 13, 14, 15, 16, 17))
            Assert.Equal("Montant: 450,00 €; Qte.: 17,00; Marge: 2,50", Ctl(Of Label)(f, "lblResume").Text)
            ' The zoom on model A (row 3, under the total): per store.
            Assert.Equal({"|M0|M1", "Ventes|6|4", "Stocks|8|2", "A livrer|6|3", "Mod A|1|Comparatif statistiques vente"}, Detail(f, 3))
        End Sub)
    End Sub

    ''' <summary>Purchases per model (A 20 at 8, B 12 at 12 in March, C 30 in May) and their zoom, then sales per model and colour.</summary>
    <Fact>
    Public Sub Achats_EtVentesParCouleur()
        Dim j = NewJeu()
        For Each a In {(0, "AR", #3/2/2024#, 20, 8, 20), (1, "BR", #3/3/2024#, 12, 12, 30), (0, "CR", #5/1/2024#, 30, 20, 50)}
            Vente(j.m(a.Item1), j.art(a.Item2), a.Item3, a.Item4, a.Item5, a.Item6, "StatAchat")
        Next
        Dim f As New frmHitParade
        Ouvre(f, Function() f.ShowDialog(TypeStatEnum.achat),
            Sub()
                Cherche(f)
                ' rank | model | stock | bought | % qtt | total | % total | markup | net margin | PAM
                Assert.Equal({"||15|32|100,0 %|304,00|100,0 %|||9,50", "1|Mod A|10|20|62,5 %|160,00|52,6 %|2,50|52,0 %|8,00",
                    "2|Mod B|5|12|37,5 %|144,00|47,4 %|2,50|52,0 %|12,00"}, Lignes(f, 0, 4, 6, 8, 9, 11, 13, 14, 15, 16))
                Assert.Equal("Montant: 304,00 €; Qte.: 32,00; Marge: 2,50", Ctl(Of Label)(f, "lblResume").Text)
                Assert.Equal({"|M0|M1", "Achats|20|0", "Stocks|8|2", "Mod A|1|Comparatif statistiques achat"}, Detail(f, 3))
            End Sub)
        OuvreVentes(Sub(v)
            Filtre(v, 3)
            Ctl(Of RadioButton)(v, "rbCouleur").Checked = True
            Cherche(v)
            ' rank | model | colour | stock | to deliver | sold
            Assert.Equal({"|||15|9|15", "1|Mod A|Rouge|8|6|6", "2|Mod B|Rouge|5|0|5", "3|Mod A|Bleu|2|3|4"}, Lignes(v, 0, 4, 5, 6, 7, 8))
        End Sub)
    End Sub

    ''' <summary>
    ''' The rules: top n or all, supplier, sub-category and criterion filters, GC sales, the
    ''' sales period, the orders' period by order or delivery date, without the internal orders.
    ''' </summary>
    <Fact>
    Public Sub Filtres_Periodes_GC()
        Dim j = NewJeu()
        Exec("UPDATE dbo.StatVente SET idClient = @p1 WHERE idArt = @p0", j.art("BR"), j.f2)
        OuvreVentes(Sub(f)
            Dim gc = Ctl(Of ucGCFilter)(f, "UcGCFilter1")
            For Each c In {(0, 0, 0, 0, GCFilterMode.All, "Mod A,Mod B,Mod C"), (1, 0, 0, 0, GCFilterMode.All, "Mod A"), (0, j.f2, 0, 0, GCFilterMode.All, "Mod C"),
                (0, 0, j.sc2, 0, GCFilterMode.All, "Mod C"), (0, 0, 0, j.crit, GCFilterMode.All, "Mod B"),
                (0, 0, 0, 0, GCFilterMode.sansCommandeGC, "Mod A,Mod C"), (0, 0, 0, 0, GCFilterMode.commandesGCSeules, "Mod B")}
                Filtre(f, c.Item1, c.Item2, c.Item3, c.Item4)
                gc.SelectedMode = c.Item5
                Cherche(f)
                Assert.Equal(c.Item6, String.Join(",", Lignes(f, 4).Skip(1)))
                If c.Item2 <> 0 Then Assert.Contains("Fournisseur: HP Fourn 2", Ctl(Of Label)(f, "lblFilter").Text)
            Next
            gc.SelectedMode = GCFilterMode.All
            ' A sold 100 more in April; its orders are due 20/04 (supplier) and 25/03 (internal).
            Periode(f, "ucDateSel", #3/1/2024#, #4/30/2024#)
            Clic(f, "btSearch")
            Assert.Equal({"||15|9|117", "1|Mod A|10|9|110"}, Lignes(f, 0, 4, 6, 7, 8).Take(2))
            For Each o In {(True, False, "3"), (True, True, "0"), (False, True, "6")}
                Ctl(Of CheckBox)(f, "chkLivr").Checked = o.Item1
                Ctl(Of CheckBox)(f, "chkExclureLesCommandesGC").Checked = o.Item2
                Cherche(f)
                Assert.Equal(o.Item3, Lignes(f, 7)(1))
            Next
        End Sub)
    End Sub

    ''' <summary>The comparison print (btPrintCompare, previewed as poste 1 asks): for each listed model its header and its per-store grid.</summary>
    <Fact>
    Public Sub ImpressionComparaison()
        NewJeu()
        OuvreVentes(Sub(f)
            Filtre(f, 2)
            Cherche(f)
            Dim doc As New List(Of String)
            Quand(Of PrintPreviewDialog)(Sub(d)
                For Each o In CType(d.Document, C1.C1Preview.C1PrintDocument).Body.Children
                    If TypeOf o Is C1.C1Preview.RenderText Then doc.Add(CType(o, C1.C1Preview.RenderText).Text.Trim())
                    Dim t = TryCast(o, C1.C1Preview.RenderTable)
                    If t IsNot Nothing AndAlso t.Cols.Count = 3 Then doc.Add(String.Join(";", Enumerable.Range(0, t.Rows.Count).Select(Function(r) String.Join("|", Enumerable.Range(0, 3).Select(Function(c) t.Cells(r, c).Text)))))
                Next
            End Sub)
            Clic(f, "btPrintCompare")
            doc.RemoveAll(Function(s) s = "")
            Assert.Equal(5, doc.Count)
            Assert.Equal("Comparaison - hit parade des modèles vendus. Cumul au modèle", doc(0))
            Assert.Matches("^1 - HP Fourn 1.* - HP Cat - HP SCat 1 - Mod A$", doc(1))
            Assert.Equal("|M0|M1;Ventes|6|4;Stocks|8|2;A livrer|6|3", doc(2))
            Assert.Matches("^2 - .* - Mod B$", doc(3))
            Assert.Equal("|M0|M1;Ventes|5|0;Stocks|5|0;A livrer|0|0", doc(4))
        End Sub)
    End Sub

End Class
