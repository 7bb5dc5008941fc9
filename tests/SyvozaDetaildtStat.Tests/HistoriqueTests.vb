Imports System.Windows.Forms
Imports Xunit
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Syvoza.Detail.dtStat
Imports Syvoza.Detail.dtStat.Tests.HitParadeTests

''' <summary>frmStatHistorique, frmStatArticlesSpeciaux, frmStatRemises and frmStatRemisesArt as the main menu opens them, on rows the tests insert.</summary>
Public Class HistoriqueTests

    ''' <summary>A model of a new supplier and one article of it per code (EAN given), in two new stores.</summary>
    Private Shared Function Articles(nom As String, ParamArray eans() As String) As (m As Integer(), idMod As Integer, arts As Long())
        ' Magasins also refreshes gMagSelector and makes the two new stores its selection, so the
        ' searches below run with both stores selected unless a test narrows it.
        Dim m = Magasins()
        ' Id appends a SCOPE_IDENTITY select and returns the new model's id; each call creates its
        ' own supplier for the model.
        Dim idMod = Id("INSERT INTO dbo.Model (nom, idFourn) VALUES (@p0, @p1)", nom, NewFournMag(1, "HP Fourn"))
        ' Articles are inserted in the order of eans, so arts(i) is the id of the article with
        ' eans(i); with no codes the array is empty.
        Return (m, idMod, eans.Select(Function(e) CLng(Id("INSERT INTO dbo.Article (idMod, codeB_EAN) VALUES (@p0, @p1)", idMod, e))).ToArray())
    End Function

    ''' <summary>
    ''' Ticks \ 10 counts microseconds; adding n and taking Mod 10^13 keeps at most 13 digits, and
    ''' the format pads to exactly 13, e.g. a value of 12348 gives "0000000012348".
    ''' </summary>
    Private Shared Function Ean(n As Integer) As String
        Return ((DateTime.Now.Ticks \ 10 + n) Mod 10000000000000L).ToString("0000000000000")
    End Function

    ''' <summary>Sales of an article on 04/03 (2), 05/03 (1), 20/03 (3) at 8 / 20, a purchase of 10 on 02/03: a malformed code refused, by day, week, month, the graph.</summary>
    <Fact>
    Public Sub Historique_JourSemaineMois_Graphique()
        Dim code = Ean(0)
        Dim a = Articles("HP Hist", code)
        ' Day Mod 2 spreads the sales over both stores: the 4th and 20th go to m(0), the 5th to
        ' m(1); the totals below add both stores.
        For Each v In {(#3/4/2024#, 2), (#3/5/2024#, 1), (#3/20/2024#, 3)}
            Vente(a.m(v.Item1.Day Mod 2), a.arts(0), v.Item1, v.Item2, 8, 20)
        Next
        ' This purchase is written to StatAchat, so the sales views count nothing on 02/03; only
        ' the purchase view below shows it.
        Vente(a.m(0), a.arts(0), #3/2/2024#, 10, 8, 20, "StatAchat")
        Dim f As New frmStatHistorique
        Ouvre(f, Function() f.ShowDialog(TypeStatEnum.typeStatV),
            Sub()
                ' The product filter's only TextBox is the barcode field; Single throws if there
                ' is not exactly one.
                Dim cb = Ctl(Of ucBaseProdFilter)(f, "UcProdFilter1").Controls.OfType(Of TextBox)().Single(), msg = ""
                cb.Text = "12AB"
                ' The handler is armed before the click, because the timer must find the message
                ' box while the click is still running, read its labels, then close it.
                Quand(Of frmMessageBox)(Sub(b) msg = String.Join(" ", b.Controls.OfType(Of Label).Select(Function(l) l.Text)))
                Clic(f, "btSearch")
                Assert.Contains("Format de code barre erroné", msg)
                ' The malformed code stops the search, so the grid has no rows under its headers.
                Assert.Empty(Lignes(f, 0))
                cb.Text = code
                ' With vides True, chkHideEmptyLines is unchecked and periods without sales are
                ' listed with zeros.
                Dim cherche = Sub(rb As String, d1 As Date, d2 As Date, vides As Boolean)
                    Ctl(Of RadioButton)(f, rb).Checked = True
                    Ctl(Of CheckBox)(f, "chkHideEmptyLines").Checked = Not vides
                    Periode(f, "ucDateSel", d1, d2)
                    Clic(f, "btSearch")
                    End Sub
                ' no | start | end | quantity | purchase | sales | markup
                cherche("rbJour", #3/4/2024#, #3/6/2024#, True)
                ' Total quantity 2 + 1 = 3, purchase 3 × 8 = 24, sales 3 × 20 = 60, markup 60 / 24
                ' = 2.50; 06/03 has no sale, so its row is all zeros.
                Assert.Equal({"Total||3|24,00|60,00|2,50", "1|04/03/2024|2|16,00|40,00|2,50", "2|05/03/2024|1|8,00|20,00|2,50", "3|06/03/2024|0|0,00|0,00|0,00"}, Lignes(f, 0, 1, 3, 4, 5, 6))
                cherche("rbJour", #3/4/2024#, #3/6/2024#, False)
                Assert.Equal({"Total||3", "1|04/03/2024|2", "2|05/03/2024|1"}, Lignes(f, 0, 1, 3))
                cherche("rbSem", #3/1/2024#, #3/20/2024#, True)
                ' 01/03/2024 is a Friday, so weeks run Sunday to Saturday and the first and last
                ' are clipped to the range; the 4th and 5th fall in week 2 (2 + 1) and the 20th in
                ' week 4 (3).
                Assert.Equal({"Total|||6", "1|01/03/2024|02/03/2024|0", "2|03/03/2024|09/03/2024|3", "3|10/03/2024|16/03/2024|0", "4|17/03/2024|20/03/2024|3"}, Lignes(f, 0, 1, 2, 3))
                cherche("rbMois", #2/15/2024#, #4/10/2024#, True)
                ' Months are clipped the same way; 2024 is a leap year, so February ends on the
                ' 29th.
                Assert.Equal({"Total|||6", "1|15/02/2024|29/02/2024|0", "2|01/03/2024|31/03/2024|6", "3|01/04/2024|10/04/2024|0"}, Lignes(f, 0, 1, 2, 3))
                Dim titre As String = Nothing
                Quand(Of frmGraph)(Sub(g) titre = g.Text)
                Clic(f, "btGraph")
                ' The graph's title follows the grouping of the last search, here by month.
                Assert.Equal("Historique des ventes groupé par mois.", titre)
            End Sub)
        ' Purchases, by the product filter (the model).
        f = New frmStatHistorique
        Ouvre(f, Function() f.ShowDialog(TypeStatEnum.typeStatA),
            Sub()
                ' Here the filter is set by model id instead of a barcode; the purchase of 10 at 8
                ' / 20 gives 80 and 200.
                Ctl(Of ucBaseProdFilter)(f, "UcProdFilter1").idMod = a.idMod
                Ctl(Of RadioButton)(f, "rbMois").Checked = True
                Periode(f, "ucDateSel", #3/1/2024#, #3/31/2024#)
                Clic(f, "btSearch")
                Assert.Equal({"Total|||10|80,00|200,00", "1|01/03/2024|31/03/2024|10|80,00|200,00"}, Lignes(f, 0, 1, 2, 3, 4, 5))
            End Sub)
    End Sub

    ''' <summary>
    ''' Gift cards (seller 1: 2 at 50, seller 2: 1 at 50; 10 more in April) and a service
    ''' (seller 1: 3 at 5 / 15) sold in March: all sellers, then seller 2 chosen in the list.
    ''' </summary>
    <Fact>
    Public Sub ArticlesSpeciaux_TousEtUnVendeur()
        Dim a = Articles("HP Carte", Ean(1), Ean(2))
        ' The first article gets typeSpecial 1 and the second 2; the gift-card view below lists
        ' arts(0) and the service view arts(1).
        Exec("UPDATE dbo.Article SET typeSpecial = CASE WHEN id = @p0 THEN 1 ELSE 2 END WHERE idMod = @p1", a.arts(0), a.idMod)
        ' The random suffix keeps seller names distinct from run to run; the first name 'HP' is
        ' why lblVendeur starts with "HP V2".
        Dim vend = {"V1", "V2"}.Select(Function(n) Id("INSERT INTO dbo.Vendeur (nom, prenom) VALUES (@p0, 'HP')", n & Guid.NewGuid().ToString("N").Substring(0, 6))).ToArray()
        ' Tuples are article index, seller index, date, quantity and purchase price; the sale
        ' price is 50 for the card and 15 for the service.
        For Each v In {(0, 0, #3/4/2024#, 2, 0), (0, 1, #3/5/2024#, 1, 0), (0, 0, #4/4/2024#, 10, 0), (1, 0, #3/6/2024#, 3, 5)}
            Vente(a.m(0), a.arts(v.Item1), v.Item3, v.Item4, v.Item5, If(v.Item1 = 0, 50, 15))
            ' Each article is sold once per date, so matching on article and date tags exactly
            ' that sale with its seller.
            Exec("UPDATE dbo.StatVente SET idVendeur = @p0 WHERE idArt = @p1 AND date = @p2", vend(v.Item2), a.arts(v.Item1), v.Item3)
        Next
        ' The seller filter is offered for a single store.
        gMagSelector.SetSelection({a.m(0)})
        Dim f As New frmStatArticlesSpeciaux
        Ouvre(f, Function() f.ShowDialog(TypeArticleSpecial.CarteCadeau),
            Sub()
                Periode(f, "ucDateVSel", #3/1/2024#, #3/31/2024#)
                Clic(f, "btSearch")
                ' code | description | qtt | average and total purchase price, average and total sale price
                Assert.Equal({"Total||3|0,00|0,00|50,00|150,00", a.arts(0) & "|HP Carte|3|0,00|0,00|50,00|150,00"}, Lignes(f, 0, 1, 2, 3, 4, 5, 6))
                Dim vendeurs As List(Of String) = Nothing
                Quand(Of frmList)(Sub(l)
                    Dim lst = l.Controls.OfType(Of ListBox).Single()
                    vendeurs = lst.Items.Cast(Of ListItem).Select(Function(i) i.Value).ToList()
                    lst.SelectedValue = vend(1)
                    l.Controls.OfType(Of FlowLayoutPanel).Single().Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                End Sub)
                Clic(f, "btVendeur")
                ' The list is expected to hold TOUS followed by the two sellers.
                Assert.Equal(3, vendeurs.Count)
                Assert.Equal("TOUS", vendeurs(0))
                Assert.StartsWith("HP V2", Ctl(Of Label)(f, "lblVendeur").Text)
                Clic(f, "btSearch")
                ' Seller 2 sold only 1 card, on 05/03, so the total is 50.
                Assert.Equal({"Total||1|0,00|0,00|50,00|50,00", a.arts(0) & "|HP Carte|1|0,00|0,00|50,00|50,00"}, Lignes(f, 0, 1, 2, 3, 4, 5, 6))
            End Sub)
        f = New frmStatArticlesSpeciaux
        Ouvre(f, Function() f.ShowDialog(TypeArticleSpecial.Service),
            Sub()
                Periode(f, "ucDateVSel", #3/1/2024#, #3/31/2024#)
                Clic(f, "btSearch")
                Assert.Equal({"Total||3|5,00|15,00|15,00|45,00", a.arts(1) & "|HP Carte|3|5,00|15,00|15,00|45,00"}, Lignes(f, 0, 1, 2, 3, 4, 5, 6))
            End Sub)
    End Sub

    ''' <summary>
    ''' Discounts in March: article 1 sold 2 at 100 and 1 at 80 (20 off), article 2 1 at 90 (10
    ''' off); 5 more in April. Per model, then article 1 by its barcode, then the zoom.
    ''' </summary>
    <Fact>
    Public Sub Remises_ModeleArticleZoom()
        Dim code = Ean(3)
        Dim a = Articles("HP Remise", code, Ean(4))
        ' Tuples are article index, date, quantity, sale price and discount; every sale is in
        ' store m(1) with a purchase price of 40.
        For Each v In {(0, #3/4/2024#, 2, 100, 0), (0, #3/5/2024#, 1, 80, 20), (1, #3/6/2024#, 1, 90, 10), (0, #4/5/2024#, 5, 80, 20)}
            Vente(a.m(1), a.arts(v.Item1), v.Item2, v.Item3, 40, v.Item4)
            Exec("UPDATE dbo.StatVente SET remise = @p0 WHERE idArt = @p1 AND date = @p2", v.Item5, a.arts(v.Item1), v.Item2)
        Next
        Dim f As New frmStatRemises
        Ouvre(f, Function() f.ShowDialog(),
            Sub()
                Periode(f, "UcDateRange1", #3/1/2024#, #3/31/2024#)
                Dim filtre = Ctl(Of ucBaseProdFilter)(f, "UcProdFilter1")
                filtre.idMod = a.idMod
                Clic(f, "btSearch")
                ' model | qtt at list price, discounted, % | average price at list price, with discount, % | total at list price, with discount, cost
                Assert.Equal({"|2|2|50,0 %|100,00|92,50|7,5 %|400,00|370,00|30,00", "HP Remise|2|2|50,0 %|100,00|92,50|7,5 %|400,00|370,00|30,00"}, Lignes(f, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12))
                Dim consult = ""
                Quand(Of frmStatConsult)(Sub(c) consult = c.Text)
                Zoom(f, 3)
                Assert.NotEqual("", consult)
                Dim art As New List(Of String)
                Quand(Of frmStatRemisesArt)(Sub(d) art.AddRange({"lblCodeBarre", "lblQPVActuel", "lblQPVRemise", "lblPVTAuPVActuel", "lblPVTIncluantRemise", "lblCout", "lblPVMActuel", "lblPVRemise"}.Select(Function(n) Ctl(Of Label)(d, n).Text)))
                ' A barcode search opens frmStatRemisesArt for that article, so the handler is
                ' armed first.
                filtre.Controls.OfType(Of TextBox)().Single().Text = code
                Clic(f, "btSearch")
                ' Article 1 in March: 3 units listed at 300, paid 200 + 80 = 280, cost 20;
                ' discounted average 280 / 3 = 93.33.
                Assert.Equal({CStr(a.arts(0)), "2,000000", "1,000000", "300,00 €", "280,00 €", "20,00 €", "100,00 €", "93,33 €"}, art)
            End Sub)
    End Sub

End Class
