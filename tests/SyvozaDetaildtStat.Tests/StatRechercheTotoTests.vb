Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Syvoza.Detail.dtStat
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Xunit

''' <summary>
''' frmStatRechercheCopyToto as the main menu opens it, on the test's stores T and U, depot D (a store), suppliers A, B:
''' Botte (A) b1 (red, packs of 6, last P.A. 41), b2 (black, 42); Sandale (B) s1; Pull (A) p1. Stock T: b1 1, b2 5;
''' U: b1 2; D: b1 10, b2 2 (P.A. 38), s1 4 (14). Bought in January at 40: T b1 6, b2 8, p1 4 (at 20); U b1 2; in
''' December T s1 3, b1 5. Sold in February at 100 (cost 40): T b1 4 (seller Paul Durand), b2 3 (client K), s1 2 at 35
''' (15); U b1 1. Orders of T: to A 20/01 b1 6 (2 to come); to D 10/02 b2 4 (3 to come). Columns: 14 P.V. unit, 19
''' sales, 22 bought, 24 sold, 25 stock, 26 to order, 27 depot, 37-40 last order and delivery, 46 on order, 47 purchases.
''' </summary>
Public Class StatRechercheTotoTests
    ''' <summary>
    ''' Ids of the test data: stores t and u, depot d, suppliers fa and fb, the client, the orders
    ''' c0 (T to supplier A) and c1 (T to depot D), and articles b1, b2, s1; Pull's article is only
    ''' reached through NewJeu's parameter array.
    ''' </summary>
    Private Class Jeu
        Public t, u, d, fa, fb, client, c0, c1 As Integer
        Public b1, b2, s1 As Long
    End Class

    ''' <summary>
    ''' The identity select is appended to the same batch, so the value Exec hands back is the id
    ''' just inserted, converted to Long.
    ''' </summary>
    Private Shared Function Id(sql As String, ParamArray v() As Object) As Long
        Return CLng(Exec(sql & "; SELECT CAST(SCOPE_IDENTITY() AS bigint)", v))
    End Function

    ''' <summary>
    ''' With seul True only store T is selected in gMagSelector; the order tests need this, because
    ''' with T and U selected btPrepareCommande stays disabled.
    ''' </summary>
    Private Shared Function NewJeu(Optional seul As Boolean = False) As Jeu
        ' NewFournMag's first argument is 1 for the suppliers, 2 for the stores and the depot, and
        ' 3 for the client.
        Dim j As New Jeu With {.t = NewFournMag(2, "Mag T"), .u = NewFournMag(2, "Mag U"), .d = NewFournMag(2, "Dépôt D"), .fa = NewFournMag(1, "Fourn A"), .fb = NewFournMag(1, "Fourn B"), .client = NewFournMag(3, "Client K")}
        ' Here @p0..@p3 are t, u, d and fa; the initials MT and MU become the per-store columns of
        ' the export, the two e-mails are the recipients the SMTP test expects, and deleting
        ' dialogOpt for the current user makes both dialogs start from their defaults.
        Exec("UPDATE dbo.FournMag SET initiales = 'MT', email = 't@mag.test' WHERE id = @p0; UPDATE dbo.FournMag SET initiales = 'MU' WHERE id = @p1; UPDATE dbo.FournMag SET email = 'a@fourn.test' WHERE id = @p3; " &
             "INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1), (@p1, 1), (@p2, 1); DELETE FROM dbo.dialogOpt WHERE uid = dbo.current_uid() AND form IN ('frmStatRechercheCopyToto', 'frmTotoPrepareCommande')", j.t, j.u, j.d, j.fa)
        ' The inner insert runs first, and its category id becomes the subcategory's idCat.
        Dim sc = Id("INSERT INTO dbo.SousCategorie (nom, idCat) VALUES ('Bottes', @p0)", Id("INSERT INTO dbo.Categorie (nom, idTVA) VALUES ('Chaussures', 1)"))
        ' Models in this order: Botte (A), Sandale (B), Pull (A), with reference "REF-" plus the
        ' name and observation 'cuir', both of which reappear in the export line.
        Dim m = {("Botte", j.fa), ("Sandale", j.fb), ("Pull", j.fa)}.Select(Function(x) Id("INSERT INTO dbo.Model (nom, idFourn, idSCat, reference, observations) VALUES (@p0, @p1, @p2, @p3, 'cuir')", x.Item1, x.Item2, sc, "REF-" & x.Item1)).ToArray()
        Dim coul = {"Rouge", "Noir"}.Select(Function(n) Id("INSERT INTO dbo.couleur (nom) VALUES (@p0)", n)).ToArray()
        ' Tuples are (model index, last P.A., pack, colour index): b1 Botte 41 pack 6 red, b2
        ' Botte 42 no pack black, s1 Sandale 15 black, Pull 20 red.
        Dim a = {(0, 41, 6, 0), (0, 42, 0, 1), (1, 15, 0, 1), (2, 20, 0, 0)}.Select(Function(x) Id("INSERT INTO dbo.Article (idMod, dernierPA, conditionnement, idCoul) VALUES (@p0, @p1, @p2, @p3)", m(x.Item1), x.Item2, x.Item3, coul(x.Item4))).ToArray()
        j.b1 = a(0) : j.b2 = a(1) : j.s1 = a(2)
        ' Positions give @p0 t, @p1 u, @p2 d, @p3 b1, @p4 b2, @p5 s1, @p6 Pull's article, @p7..@p9
        ' the three models, @p10 the new seller, @p11 the client, @p12 supplier A.
        Dim p As Object() = {j.t, j.u, j.d, a(0), a(1), a(2), a(3), m(0), m(1), m(2), Id("INSERT INTO dbo.Vendeur (nom, prenom) VALUES ('Durand', 'Paul')"), j.client, j.fa}
        Exec("INSERT INTO dbo.StockMag (idMag, idArt, quantite, prixAchatMoy, prixVente) VALUES (@p0, @p3, 1, 40, 100), (@p0, @p4, 5, 40, 100), (@p1, @p3, 2, 40, 100), (@p2, @p3, 10, 38, 100), (@p2, @p4, 2, 38, 100), (@p2, @p5, 4, 14, 35)", p)
        ' Only the January rows fall in the screen's purchase period; the two December rows serve
        ' the last-delivery columns only.
        Exec("INSERT INTO dbo.StatAchat (idMag, idArt, idMod, date, quantite, prixAchat, prixVente) VALUES (@p0, @p3, @p7, '2024-01-05', 6, 40, 100), (@p0, @p4, @p7, '2024-01-10', 8, 40, 100), (@p0, @p6, @p9, '2024-01-15', 4, 20, 50), " &
             "(@p1, @p3, @p7, '2024-01-08', 2, 40, 100), (@p0, @p5, @p8, '2023-12-12', 3, 15, 35), (@p0, @p3, @p7, '2023-12-20', 5, 40, 100)", p)
        ' The March sale of 9 b1 in T lies outside the February sales period, so no total counts
        ' it.
        Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente, idVendeur, idClient) VALUES (@p0, @p3, @p7, '2024-02-03', '1000', 4, 40, 100, @p10, NULL), " &
             "(@p0, @p4, @p7, '2024-02-04', '1100', 3, 40, 100, NULL, @p11), (@p0, @p5, @p8, '2024-02-05', '1200', 2, 15, 35, NULL, NULL), (@p1, @p3, @p7, '2024-02-06', '1300', 1, 40, 100, NULL, NULL), (@p0, @p3, @p7, '2024-03-10', '1000', 9, 40, 100, NULL, NULL)", p)
        j.c0 = CInt(Id("INSERT INTO dbo.Commande (idFourn, idMag, dateCom) VALUES (@p12, @p0, '2024-01-20')", p))
        ' idFourn is @p2, the depot, so c1 is an internal order rather than a supplier order.
        j.c1 = CInt(Id("INSERT INTO dbo.Commande (idFourn, idMag, dateCom) VALUES (@p2, @p0, '2024-02-10')", p))
        ' This batch numbers its own parameters: c0 orders 6 b1 with 2 still to come, c1 orders 4
        ' b2 with 3 to come.
        Exec("INSERT INTO dbo.LigneCom (idCom, idArt, quantiteCom, quantiteRest, prixAchat, prixVente) VALUES (@p0, @p2, 6, 2, 40, 100), (@p1, @p3, 4, 3, 38, 100)", j.c0, j.c1, j.b1, j.b2)
        ' The selector is refreshed first so that it knows the stores just created before they are
        ' selected.
        gMagSelector.Refresh()
        gMagSelector.SetSelection(If(seul, {j.t}, {j.t, j.u}))
        Return j
    End Function

#Region "Driving the screen"
    ''' <summary>
    ''' State shared by the helpers: reponses are pending handlers for the next dialogs, messages
    ''' collects the text of each frmMessageBox, and vus holds forms already dealt with so that a
    ''' later tick skips them.
    ''' </summary>
    Private Shared ReadOnly reponses As New List(Of Func(Of Form, Boolean)), messages As New List(Of String), vus As New HashSet(Of Form)

    ''' <summary>Opens the screen as the menu does (purchases in January, sales in February), runs act.</summary>
    Private Shared Sub Ecran(type As TypeStatEnum, act As Action(Of frmStatRechercheCopyToto))
        ' Shown runs inside ShowDialog, so an exception there is kept in err and rethrown only
        ' after the dialog has closed.
        Dim err As Exception = Nothing
        ' messages is cleared per screen, not after it, so tests read the messages of the last
        ' Ecran once it returns.
        messages.Clear()
        ' A Windows Forms timer ticks on the UI thread even inside nested modal loops, so Repondre
        ' can answer dialogs that a button click inside act opens.
        Using frm As New frmStatRechercheCopyToto, t As New Timer With {.Interval = 20}
            AddHandler t.Tick, AddressOf Repondre
            AddHandler frm.Shown, Sub()
                Try
                    t.Start()
                    C(Of ucDateRange)(frm, "ucDateASel").InitValues(#1/1/2024#, #1/31/2024#)
                    C(Of ucDateRange)(frm, "ucDateVSel").InitValues(#2/1/2024#, #2/29/2024#)
                    act(frm)
                Catch ex As Exception
                    err = ex
                End Try
                frm.Close()
            End Sub
            ' ShowDialog is given the statistic type; Shown then sets both date ranges, runs act
            ' and closes the form, which ends this call.
            frm.ShowDialog(type)
        End Using
        ' Handlers that were never used are dropped so that they cannot answer a dialog of the
        ' next screen.
        reponses.Clear()
        ' err.ToString keeps the original type and stack trace in the message of the new
        ' exception.
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    Private Shared Sub Repondre(sender As Object, e As EventArgs)
        ' The list is copied first because closing a form changes Application.OpenForms during the
        ' loop.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not vus.Contains(x)).ToList()
            If TypeOf f Is frmMessageBox Then
                vus.Add(f)
                ' Labels are joined with spaces and line breaks flattened, and the tests compare
                ' the resulting strings exactly.
                messages.Add(String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text)).Replace(vbCrLf, " "))
                f.Close()
            Else
                ' The first handler that accepts the form acts on it and is removed, so handlers
                ' are used once and in registration order; a form that no handler accepts is not
                ' marked and is tried again on the next tick.
                Dim r = reponses.FirstOrDefault(Function(x) x(f))
                If r IsNot Nothing Then vus.Add(f) : reponses.Remove(r)
            End If
        Next
    End Sub

    ''' <summary>The next dialog of type T goes to act.</summary>
    Private Shared Sub Repondre(Of T As Form)(act As Action(Of T))
        ' Returning False for other form types lets the handler wait for its own dialog.
        reponses.Add(Function(f)
            If TypeOf f IsNot T Then Return False
            act(DirectCast(f, T))
            Return True
        End Function)
    End Sub

    ''' <summary>Order options (threshold, e-mails), after check.</summary>
    Private Shared Sub Options(seuil As Integer, Optional check As Action(Of frmTotoPrepareCommande) = Nothing, Optional mails As Boolean = False)
        ' check runs before any value is set, so it sees the dialog as it opened.
        Repondre(Of frmTotoPrepareCommande)(Sub(o)
            check?.Invoke(o)
            C(Of C1NumericEdit)(o, "tbSeuilStock").Value = seuil
            C(Of CheckBox)(o, "chkSendMailFourn").Checked = mails
            C(Of CheckBox)(o, "chkSendMailMag").Checked = mails
            C(Of Button)(o, "btOK").PerformClick()
        End Sub)
    End Sub

    ''' <summary>The next frmList chooses the line starting with texte.</summary>
    Private Shared Sub Choisir(texte As String)
        Repondre(Of frmList)(Sub(f)
            ' Single requires exactly one ListBox, and First throws if no item text starts with
            ' texte.
            Dim l = f.Controls.OfType(Of ListBox)().Single()
            l.SelectedIndex = Enumerable.Range(0, l.Items.Count).First(Function(i) l.GetItemText(l.Items(i)).StartsWith(texte))
            f.AcceptButton.PerformClick()
        End Sub)
    End Sub

    ''' <summary>btSelectDepots: only depot id ticked.</summary>
    Private Shared Sub Depot(f As Form, id As Integer)
        ' The handler takes the next form that holds a CheckedListBox, whatever its type, and
        ' ticks only the item whose ListItem.ID equals id.
        reponses.Add(Function(x)
            Dim l = x.Controls.OfType(Of CheckedListBox)().FirstOrDefault()
            If l Is Nothing Then Return False
            For i = 0 To l.Items.Count - 1
                l.SetItemChecked(i, DirectCast(l.Items(i), ListItem).ID = id)
            Next
            x.AcceptButton.PerformClick()
            Return True
        End Function)
        ' The handler is registered before the click, because the click opens the dialog.
        C(Of Button)(f, "btSelectDepots").PerformClick()
    End Sub

    Private Shared Function C(Of T As Control)(f As Control, nom As String) As T
        ' Find searches nested controls too, and index 0 throws when no control has that name.
        Return DirectCast(f.Controls.Find(nom, True)(0), T)
    End Function

    Private Shared Function Cherche(f As Form, Optional noCumul As Boolean = False) As C1FlexGrid
        ' Tests that look rows up by article id pass noCumul True; those that look them up by
        ' model name keep the cumulated view.
        C(Of CheckBox)(f, "chkNoCumul").Checked = noCumul
        C(Of Button)(f, "btSearch").PerformClick()
        Return C(Of C1FlexGrid)(f, "fgResult")
    End Function

    ''' <summary>Commands of the status bar menu or its column submenu.</summary>
    Private Shared Sub Menu(f As Form, ParamArray textes() As String)
        ' m is a lazy query over the items of the status bar's drop-downs, evaluated anew at each
        ' lookup.
        Dim m = C(Of StatusStrip)(f, "C1StatusBar1").Items.OfType(Of ToolStripDropDownItem)().SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripItem)())
        For Each t In textes
            ' Adding one more level lets a text match either a menu command or an item of one of
            ' its submenus; First throws if none matches.
            m.Concat(m.OfType(Of ToolStripDropDownItem)().SelectMany(Function(s) s.DropDownItems.OfType(Of ToolStripItem)())).First(Function(i) i.Text = t).PerformClick()
        Next
    End Sub

    Private Shared Function Lignes(g As C1FlexGrid) As List(Of Row)
        ' Data starts at row 2, row 1 being the totals row that the tests read directly, and group
        ' node rows are left out; Math.Max avoids a negative count on a grid with fewer than two
        ' rows.
        Return Enumerable.Range(2, Math.Max(0, g.Rows.Count - 2)).Select(Function(r) g.Rows(r)).Where(Function(r) Not r.IsNode).ToList()
    End Function

    ''' <summary>The row of a model (name) or article (id).</summary>
    Private Shared Function Ligne(g As C1FlexGrid, cle As Object) As Row
        ' A String key is matched against the Modèle column, any other key against column 0 as an
        ' article id; Single fails on zero or several matches.
        Return Lignes(g).Single(Function(r) If(TypeOf cle Is String, CStr(r(g.Cols("Modèle").Index)) = cle, CLng(r(0)) = CLng(cle)))
    End Function

    Private Shared Function Vs(r As Row, ParamArray cols() As Integer) As Decimal?()
        ' Values are rounded to 2 decimals, and an empty cell stays Nothing, so the asserts can
        ' tell an empty cell from zero.
        Return cols.Select(Function(c) If(r(c) Is Nothing, Nothing, CType(Math.Round(CDec(r(c)), 2), Decimal?))).ToArray()
    End Function

    Private Shared Function Col(g As C1FlexGrid, c As Integer, ParamArray arts() As Long) As Decimal?()
        ' Returns column c for each listed article, in the order given.
        Return arts.Select(Function(a) Vs(Ligne(g, a), c)(0)).ToArray()
    End Function

    Private Shared Function Commandes(j As Jeu) As String
        ' Lists only T's orders created after c1, each line as
        ' supplier:article:ordered:rest:P.A.:P.V.:sender's P.A. in article order; concat_ws drops
        ' NULLs, so supplier lines have six fields and depot lines seven, and an aggregate over no
        ' rows is NULL, which TryCast turns into Nothing.
        Return TryCast(Exec("SELECT string_agg(concat_ws(':', c.idFourn, l.idArt, l.quantiteCom, l.quantiteRest, l.prixAchat, l.prixVente, l.prixAchatExpediteur), ' ' ORDER BY l.idArt) " &
                         "FROM dbo.Commande c JOIN dbo.LigneCom l ON l.idCom = c.id WHERE c.idMag = @p0 AND c.id > @p1", j.t, j.c1), String)
    End Function

    Private Shared Function Stock(idMag As Integer, idArt As Long) As Decimal
        Return CDec(Exec("SELECT quantite FROM dbo.StockMag WHERE idMag = @p0 AND idArt = @p1", idMag, idArt))
    End Function

    Private Shared Function Reste(idCom As Integer) As Decimal
        ' Each order in this data has a single line, so the scalar is that line's rest.
        Return CDec(Exec("SELECT quantiteRest FROM dbo.LigneCom WHERE idCom = @p0", idCom))
    End Function
#End Region

    <Fact>
    Public Sub QuatreTypes_SurLeursPeriodesLesMagasinsEtLeFiltreProduit()
        ' Purchases: Botte 6+8+2 = 16 bought, for 640 at 40; Pull 4 at 20 = 80. Sales: Botte 4+3+1
        ' = 8, for 800, with cost 8×40 = 320; Sandale 2 for 70; total 10 for 870.
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Achats, Sub(f)
            Dim g = Cherche(f)
            ' December's purchases are out of the period.
            Assert.Equal(2, Lignes(g).Count)
            Assert.Equal({16D, 640D, 40D}, Vs(Ligne(g, "Botte"), 22, 47, 12))
            Assert.Equal({4D, 80D}, Vs(Ligne(g, "Pull"), 22, 47))
        End Sub)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            Assert.Equal({8D, 800D, 100D, 320D}, Vs(Ligne(g, "Botte"), 24, 19, 14, 47))
            Assert.Equal({2D, 70D}, Vs(Ligne(g, "Sandale"), 24, 19))
            Assert.Equal({10D, 870D}, Vs(g.Rows(1), 24, 19))
            ' With supplier B as filter only Sandale is left; column 2 shows the model name.
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.fb
            Assert.Equal("Sandale", CStr(Lignes(Cherche(f)).Single()(2)))
        End Sub)
        ' A row the second statistic lacks shows none of its amounts.
        Ecran(TypeStatEnum.AchatVente, Sub(f)
            Dim g = Cherche(f)
            ' Column 48 is 8 sold out of 16 bought, that is 0.5.
            Assert.Equal({16D, 8D, 800D, 0.5D}, Vs(Ligne(g, "Botte"), 22, 24, 19, 48))
            Assert.Equal({4D, Nothing, Nothing}, Vs(Ligne(g, "Pull"), 22, 24, 19))
        End Sub)
        Ecran(TypeStatEnum.VenteAchat, Sub(f)
            Dim g = Cherche(f)
            Assert.Equal(2, Lignes(g).Count)
            ' The rows come from the sales, so Sandale shows; its only purchase is from December
            ' and lies outside the period.
            Assert.Equal({8D, 16D, 640D}, Vs(Ligne(g, "Botte"), 24, 22, 47))
            Assert.Equal({2D, Nothing, Nothing}, Vs(Ligne(g, "Sandale"), 24, 22, 47))
        End Sub)
    End Sub

    <Fact>
    Public Sub Groupement_SousTotalParFournisseur()
        NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            ' Index 1 groups by supplier: A totals Botte's 8 sold for 800, Pull having no sale,
            ' and B totals Sandale's 2.
            C(Of ComboBox)(f, "cbGroupement").SelectedIndex = 1
            Dim noeuds = Enumerable.Range(2, g.Rows.Count - 2).Select(Function(r) g.Rows(r)).Where(Function(r) r.IsNode).ToList()
            ' The first 7 characters hold the supplier name, as the node text carries more after
            ' it.
            Assert.Equal({"Fourn A", "Fourn B"}, noeuds.Select(Function(r) g.GetDataDisplay(r.Index, 0).Substring(0, 7)))
            Assert.Equal({8D, 800D, 100D}, Vs(noeuds(0), 24, 19, 14))
            Assert.Equal({2D, 35D}, Vs(noeuds(1), 24, 14))
        End Sub)
    End Sub

    <Fact>
    Public Sub TypeDeVente_ClientEtVendeur()
        ' With T alone, mode 1 keeps the sales without a client (Botte 4 and Sandale 2) and mode 2
        ' keeps only the client's sale of 3.
        Dim j = NewJeu(True)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim mode = C(Of ucGCFilter)(f, "UcGCFilterTypeVente").Controls.OfType(Of ComboBox)().Single()
            mode.SelectedIndex = 1
            Assert.Equal({4D, 2D}, Lignes(Cherche(f)).Select(Function(x) CDec(x(24))))
            mode.SelectedIndex = 2
            Assert.Equal(3D, CDec(Lignes(Cherche(f)).Single()(24)))
            ' The client's full raison_sociale is read back rather than assumed, and Choisir is
            ' registered before the button opens the list.
            Choisir(CStr(Exec("SELECT raison_sociale FROM dbo.FournMag WHERE id = @p0", j.client)))
            C(Of Button)(f, "btClient").PerformClick()
            Assert.StartsWith("Client K", C(Of Label)(f, "lblClients").Text)
            Assert.Equal(3D, CDec(Lignes(Cherche(f, True)).Single()(24)))
            mode.SelectedIndex = 0
            ' Back to all sale types, choosing the seller keeps only his sale: 4 at 100 = 400.
            Choisir("Paul Durand")
            C(Of Button)(f, "btVendeur").PerformClick()
            Dim r = Lignes(Cherche(f)).Single()
            Assert.Equal({4D, 400D}, Vs(r, 24, 19))
        End Sub)
    End Sub

    <Fact>
    Public Sub StocksDepotEnCommandeDernieresCommandeEtLivraison()
        ' Both orders lie in the order period; with one depot chosen its stock is column 27 and
        ' column 28 is hidden.
        Dim j = NewJeu(True)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Menu(f, "Stocks", "Stock dépôts", "Stock en commande")
            Depot(f, j.d)
            C(Of ucDateRange)(f, "ucDateComSel").InitValues(#1/1/2024#, #2/29/2024#)
            Dim g = Cherche(f, True)
            Assert.StartsWith("Dépôt D", C(Of Label)(f, "lblDepots").Text)
            Assert.StartsWith("Stock Dépôt D", g.Cols(27).Caption)
            Assert.True(g.Cols(27).Visible AndAlso Not g.Cols(28).Visible)
            ' Stock, depot's, to come from suppliers, last P.A., last order, last delivery, pack.
            Assert.Equal({1D, 10D, 2D, 41D, 6D, 6D, 6D}, Vs(Ligne(g, j.b1), 25, 27, 46, 50, 38, 40, 57))
            Assert.Equal({#1/20/2024#, #1/5/2024#}, {CDate(Ligne(g, j.b1)(37)), CDate(Ligne(g, j.b1)(39))})
            ' b2 has nothing to come from suppliers, since c1 goes to the depot, yet c1 is still
            ' its last order (4); its last delivery is the January purchase of 8.
            Assert.Equal({5D, 2D, Nothing, 42D, 4D, 8D}, Vs(Ligne(g, j.b2), 25, 27, 46, 50, 38, 40))
            Assert.Equal({Nothing, 4D, 3D}, Vs(Ligne(g, j.s1), 25, 27, 40))
            ' s1 has no stock in T; its last delivery is the December purchase of 3, so that
            ' column does not follow the purchase period.
            Assert.Equal(#12/12/2023#, CDate(Ligne(g, j.s1)(39)))
        End Sub)
    End Sub

    <Fact>
    Public Sub CommandeFournisseur_PrepareeValideeRecueEtEnvoyee()
        Dim j = NewJeu(True)
        ' The server is started before the screen so that the ServeurSMTP option exists when the
        ' order mails are sent, and Finally removes it even if the test fails.
        Dim smtp As New Serveur
        Try
            Ecran(TypeStatEnum.Ventes, Sub(f)
                C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.fa
                Dim g = Cherche(f, True)
                ' The filter leaves one supplier and no depot is chosen, so only the supplier
                ' order is possible; mails are turned on.
                Options(3, Sub(o) Assert.True(C(Of RadioButton)(o, "rbFournisseur").Checked AndAlso Not C(Of RadioButton)(o, "rbInterne").Enabled), True)
                C(Of Button)(f, "btPrepareCommande").PerformClick()
                ' b1 (stock 1) sold 4: a pack of 6; b2 (stock 5) is over the threshold.
                Assert.Equal({6D, Nothing}, Col(g, 26, j.b1, j.b2))
                C(Of Button)(f, "btValidCommande").PerformClick()
                Assert.False(C(Of Button)(f, "btValidCommande").Visible)
            End Sub)
        Finally
            smtp.Dispose()
        End Try
        ' Validating also receives the earlier order to A: one article in one order line.
        Assert.Equal({$"Commande n° {Exec("SELECT MAX(id) FROM dbo.Commande WHERE idMag = @p0", j.t)} enregistrée : 1 article(s) 1 ligne(s) de commande reçue(s)"}, messages)
        ' The new line orders 6 b1 at its last P.A. of 41, all 6 still to come.
        Assert.Equal(j.fa & ":" & j.b1 & ":6.00:6.00:41.00:100.00", Commandes(j))
        ' The January order to A is received in T; the order to the depot stays to come.
        Assert.Equal({0D, 3D}, {Reste(j.c0), Reste(j.c1)})
        ' T's stock of b1 is 1 plus the 2 received from c0, and the reception is written to
        ' StatAchat under today's date.
        Assert.Equal(3D, Stock(j.t, j.b1))
        Assert.Equal(2D, CDec(Exec("SELECT quantite FROM dbo.StatAchat WHERE idMag = @p0 AND idArt = @p1 AND date = CAST(GETDATE() AS date)", j.t, j.b1)))
        ' One mail goes to supplier A and one to store T.
        Assert.Equal({"a@fourn.test", "t@mag.test"}, smtp.Rcpt.OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub CommandeInterne_BorneeParLesDisponibilitesDuDepot()
        Dim j = NewJeu(True)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Menu(f, "Stock dépôts")
            Depot(f, j.d)
            ' No supplier filter here, so the rows span suppliers A and B.
            Dim g = Cherche(f, True)
            C(Of Button)(f, "btDisposDepot").PerformClick()
            ' The depot's stock less what its orders still have to deliver.
            Assert.Equal({10D, -1D, 4D}, Col(g, 27, j.b1, j.b2, j.s1))
            Options(6, Sub(o)
                Assert.False(C(Of RadioButton)(o, "rbFournisseur").Enabled)
                ' The supplier order is disabled, and with a single depot chosen no depot combo is
                ' needed.
                Assert.True(C(Of RadioButton)(o, "rbInterne").Checked AndAlso Not C(Of ComboBox)(o, "cbDepot").Visible)
            End Sub)
            C(Of Button)(f, "btPrepareCommande").PerformClick()
            ' b2 gets nothing, since the depot has less than zero to give.
            Assert.Equal({6D, Nothing, 2D}, Col(g, 26, j.b1, j.b2, j.s1))
            C(Of Button)(f, "btValidCommande").PerformClick()
        End Sub)
        Assert.EndsWith("2 article(s) 1 ligne(s) de commande reçue(s)", messages.Single())
        ' The lines go to the depot, the last field being the depot's average purchase price (38
        ' for b1, 14 for s1).
        Assert.Equal($"{j.d}:{j.b1}:6.00:6.00:41.00:100.00:38.00 {j.d}:{j.s1}:2.00:2.00:15.00:0.00:14.00", Commandes(j))
        ' The February order to the depot is received: b2 leaves D for T.
        Assert.Equal({8D, -1D}, {Stock(j.t, j.b2), Stock(j.d, j.b2)})
        Assert.Equal(0D, Reste(j.c1))
    End Sub

    <Fact>
    Public Sub Regles_LeSeuilChoisitLesArticlesUnSeulFournisseurUnMagasin()
        Dim j = NewJeu(True)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.fa
            Dim g = Cherche(f, True)
            Options(6)
            C(Of Button)(f, "btPrepareCommande").PerformClick()
            ' With threshold 6, b2 (stock 5) now falls under it and gets 3, while b1 still gets
            ' its pack of 6.
            Assert.Equal({6D, 3D}, Col(g, 26, j.b1, j.b2))
            Options(1)
            C(Of Button)(f, "btPrepareCommande").PerformClick()
            ' Threshold 1 leaves every line without a quantity, so validating only shows a
            ' message.
            Assert.True(Lignes(g).All(Function(r) r(26) Is Nothing))
            C(Of Button)(f, "btValidCommande").PerformClick()
            Assert.Equal("Aucune quantité à commander", messages.Last())
            ' Two suppliers and no depot: no kind of order is possible.
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = 0
            Cherche(f, True)
            Options(6, Sub(o) Assert.True(Not C(Of RadioButton)(o, "rbFournisseur").Enabled AndAlso C(Of Label)(o, "lblFournDisabled").Visible AndAlso Not C(Of RadioButton)(o, "rbInterne").Enabled))
            C(Of Button)(f, "btPrepareCommande").PerformClick()
            Assert.Equal("Aucun type de bon n'est possible pour cette recherche", messages.Last())
            Assert.False(C(Of Button)(f, "btValidCommande").Visible)
            ' A search in the cumulated view hides the preparation button.
            Cherche(f)
            Assert.False(C(Of Button)(f, "btPrepareCommande").Visible)
        End Sub)
        ' With T and U selected, preparation is disabled from the start.
        gMagSelector.SetSelection({j.t, j.u})
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Cherche(f, True)
            Assert.False(C(Of Button)(f, "btPrepareCommande").Enabled)
        End Sub)
        ' None of these steps created an order.
        Assert.Null(Commandes(j))
    End Sub

    <Fact>
    Public Sub ExportDetailMagasins_EtSonAnnulation()
        ' Two stores are selected, so the export has the MT and MU columns.
        Dim j = NewJeu()
        Dim fichier = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
        ' The first pass writes the file; the second gives another name and cancels.
        For Each annule In {False, True}
            reponses.Add(Function(f)
                If f.GetType().Name <> "DialogForm" Then Return False
                ' The save dialog is recognised by its type name; its second combo takes the file
                ' name and its second button confirms.
                f.Controls.OfType(Of ComboBox)().ElementAt(1).Text = If(annule, fichier & "2", fichier)
                f.Controls.OfType(Of Button)().ElementAt(1).PerformClick()
                Return True
            End Function)
            Ecran(TypeStatEnum.Ventes, Sub(f)
                Menu(f, "Stocks")
                Cherche(f, True)
                ' Cancel is pressed in frmStatus as soon as the export lets it act (its first DoEvents).
                Dim s = DirectCast(GetType(frmStatRechercheCopyToto).GetField("_frmS", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), frmStatus)
                ' BeginInvoke delays the click until the export pumps messages, so Cancel hits a
                ' running export.
                AddHandler s.VisibleChanged, Sub() If annule AndAlso s.Visible Then s.BeginInvoke(New Action(Sub() s.Controls.OfType(Of Button)().Single().PerformClick()))
                Menu(f, "Export détail magasins")
            End Sub)
        Next
        Dim l = IO.File.ReadAllLines(fichier)
        ' Dots in the pattern stand for the accented letters of the header.
        Assert.Matches("^Code Syvoza;EAN;Fournisseur;Mod.le;Categ;Sous categ;Couleur;Taille;Observation;Crit.re;Stocks;P.V.M.;P.V.T.;Qtt V.;MT;MU;R.f.rence$", l(0))
        Assert.Equal(4, l.Length)
        Assert.StartsWith(j.b1 & ";;Fourn A", l(1))
        ' For b1: stock 1+2 = 3, sold 4+1 = 5 at 100, so 500, with 4 sold in T and 1 in U; numbers
        ' use a decimal comma.
        Assert.EndsWith(";Botte;Chaussures;Bottes;Rouge;;""cuir"";;3,00;100;500;5;4,00;1,00;""REF-Botte""", l(1))
        ' Cancelled: no file, no end message.
        Assert.False(IO.File.Exists(fichier & "2"))
        ' Ecran clears messages on each run, so only the cancelled run is checked here.
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub Zooms_ArticleEtModele()
        Dim j = NewJeu(True)
        Dim article As String = Nothing, modele As String = Nothing
        ' Both handlers are registered before the screen opens; each reads its dialog and closes
        ' it.
        Repondre(Of frmStartArticleConsult)(Sub(a)
            Dim d = C(Of C1FlexGrid)(a, "fgResult")
            ' The row whose first column is store T.
            Dim r = Enumerable.Range(1, d.Rows.Count - 1).Single(Function(i) CInt(d(i, 0)) = j.t)
            article = String.Join("|", {2, 3, 4}.Select(Function(c) d.GetDataDisplay(r, c)))
            a.Close()
        End Sub)
        Repondre(Of frmStatConsult)(Sub(s)
            modele = s.Text & "|" & C(Of C1FlexGrid)(s, "fgDetail").GetDataDisplay(1, 1)

            s.Close()
        End Sub)
        ' DoubleClickGrid is protected in frmBaseGrid, so it is invoked by reflection after
        ' selecting the row.
        Dim zoom = Sub(f As Form, g As C1FlexGrid, r As Integer)
            g.Select(r, 0)
            GetType(frmBaseGrid).GetMethod("DoubleClickGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {r, 0})
        End Sub
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Menu(f, "Stock en commande")
            C(Of ucDateRange)(f, "ucDateComSel").InitValues(#1/1/2024#, #2/29/2024#)
            Dim g = Cherche(f, True)
            ' An article row (detailed view) opens frmStartArticleConsult; a model row (cumulated
            ' view) opens frmStatConsult.
            zoom(f, g, Ligne(g, j.b1).Index)
            g = Cherche(f)
            zoom(f, g, Ligne(g, "Botte").Index)
        End Sub)
        ' Mag T: sold, in stock, still to come.
        Assert.Equal("4|1|2", article)
        ' 7 is Botte's sales in T in February: 4 of b1 and 3 of b2.
        Assert.Equal("Statistiques Vente - Détail modèle - Quantités vendues|7", modele)
    End Sub

#Region "SMTP"
    ''' <summary>An SMTP server named by option ServeurSMTP (dbo.globalOpt); notes each recipient.</summary>
    Private Class Serveur
        Implements IDisposable
        Public ReadOnly Rcpt As New List(Of String)
        ''' <summary>
        ''' Port 0 lets the system choose a free loopback port.
        ''' </summary>
        Private ReadOnly l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)

        Public Sub New()
            l.Start()
            Exec("DELETE FROM dbo.globalOpt WHERE cle = 'ServeurSMTP'; INSERT INTO dbo.globalOpt (cle, valeur) VALUES ('ServeurSMTP', @p0)", "127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port)
            Threading.Tasks.Task.Run(
                Sub()
                    ' Each accepted connection gets a minimal SMTP dialogue; the loop ends when
                    ' Stop makes the blocked AcceptTcpClient throw.
                    Do
                        Using c = l.AcceptTcpClient(), s = c.GetStream(), r As New IO.StreamReader(s), w As New IO.StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
                            w.WriteLine("220 test")
                            Dim data = False, t = r.ReadLine()
                            While t IsNot Nothing AndAlso Not t.StartsWith("QUIT")
                                ' Recipients are kept without their angle brackets.
                                If t.StartsWith("RCPT TO:") Then Rcpt.Add(t.Substring(8).Trim("<"c, ">"c))
                                ' Outside DATA every line gets an answer, 354 for DATA itself and
                                ' 250 otherwise; inside DATA body lines get none, and the closing
                                ' "." gets 250.
                                If Not data OrElse t = "." Then w.WriteLine(If(t.StartsWith("DATA"), "354 go", "250 ok"))
                                ' data turns True on DATA and stays so until the "." line.
                                data = t.StartsWith("DATA") OrElse data AndAlso t <> "."
                                t = r.ReadLine()
                            End While
                            w.WriteLine("221 bye")
                        End Using
                    Loop
                End Sub)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The option is removed before the listener stops.
            Exec("DELETE FROM dbo.globalOpt WHERE cle = 'ServeurSMTP'")
            l.Stop()
        End Sub
    End Class
#End Region
End Class
