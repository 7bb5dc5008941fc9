Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports Syvoza.Detail.dtStat
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Xunit

''' <summary>
''' frmStatRecherche as the main menu opens it (New, then ShowDialog(type)), on two stores of the test's own
''' (Mag N, Mag S) and three models (Botte, Sandale of Fourn B, Pull): purchases in January 2024, sales in
''' February 2024, one purchase and one sale outside these periods. Grid columns: 14 bought, 15 retro, 16 sold,
''' 17 stock, 18 weeks, 19 ratio, 20 P.A. unit, 21 P.A. total, 22 P.V. total of purchases, 23 margin, 27 P.V.
''' unit, 28 sales incl. VAT, 29 P.A. of sales, 31 discount, 33 sales excl. VAT, 34 gain, 37 stock value, 38 P.V.
''' </summary>
Public Class StatRechercheTests
    ''' <summary>
    ''' Ids of the rows that later asserts compare with: the two stores, the two suppliers, the
    ''' client, and the articles Botte rouge 38, Botte noire 38 and Sandale noire 38.
    ''' </summary>
    Private Class Jeu
        Public m1, m2, f1, f2, client As Integer
        Public aR38, aN38, bN38 As Long
    End Class

    ''' <summary>
    ''' Sends the insert and SCOPE_IDENTITY() in one batch, so the identity read is the one that
    ''' this insert created. The query's result is cast to bigint and returned as Long.
    ''' </summary>
    Private Shared Function Id(sql As String, ParamArray v() As Object) As Long
        Return CLng(Exec(sql & "; SELECT CAST(SCOPE_IDENTITY() AS bigint)", v))
    End Function

    ''' <summary>The test's rows; both its stores selected; the screen's saved options cleared.</summary>
    Private Shared Function NewJeu() As Jeu
        ' Mag N ends up as m1 and Mag S as m2. The store export names its per-store columns after
        ' the initials set on the next line, which is why it shows MN and MS.
        Dim j As New Jeu With {.m1 = NewFournMag(2, "Mag N"), .m2 = NewFournMag(2, "Mag S"), .f1 = NewFournMag(1, "Fourn A"), .f2 = NewFournMag(1, "Fourn B"), .client = NewFournMag(3, "Client K")}
        ' Both stores become visible to poste 1. The screen's saved options for the current user
        ' are deleted, so a column layout saved by an earlier test cannot leak in. MenuDesColonnes
        ' shows that these options survive from one opening of the screen to the next.
        Exec("UPDATE dbo.FournMag SET initiales = CASE id WHEN @p0 THEN 'MN' ELSE 'MS' END WHERE id IN (@p0, @p1); INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1), (@p1, 1); DELETE FROM dbo.dialogOpt WHERE uid = dbo.current_uid() AND form = 'frmStatRecherche'", j.m1, j.m2)
        Dim vend = Id("INSERT INTO dbo.Vendeur (nom, prenom) VALUES ('Dupont', 'Jean')")
        ' Each category is inserted inside the argument list, before its subcategory. Chaussures
        ' gets idTVA 1 and Bottes; Vêtements gets idTVA 2 and Pulls. ToArray forces the lazy
        ' Select, so every insert runs here.
        Dim sc = {1, 2}.Select(Function(t) Id("INSERT INTO dbo.SousCategorie (nom, idCat) VALUES (@p0, @p1)", {"Bottes", "Pulls"}(t - 1),
                     Id("INSERT INTO dbo.Categorie (nom, idTVA) VALUES (@p0, @p1)", {"Chaussures", "Vêtements"}(t - 1), t))).ToArray()
        ' Botte and Pull belong to Fourn A and Sandale to Fourn B. Botte and Sandale share the
        ' Bottes subcategory. That is how grouping by category then supplier gives Chaussures = 18
        ' + 8.
        Dim m = {("Botte", j.f1, sc(0)), ("Sandale", j.f2, sc(0)), ("Pull", j.f1, sc(1))}.Select(Function(x) Id("INSERT INTO dbo.Model (nom, idFourn, idSCat, reference, observations) VALUES (@p0, @p1, @p2, @p3, 'obs')", x.Item1, x.Item2, x.Item3, "REF-" & x.Item1)).ToArray()
        Dim coul = {"Rouge", "Noir"}.Select(Function(n) Id("INSERT INTO dbo.couleur (nom) VALUES (@p0)", n)).ToArray()
        Dim tail = {"38", "40"}.Select(Function(n) Id("INSERT INTO dbo.Taille (nom) VALUES (@p0)", n)).ToArray()
        ' Botte rouge 38, rouge 40, noir 38; Sandale noire 38; Pull rouge 40, noir 38 (never stocked nor sold).
        Dim a = {(0, 0, 0), (0, 0, 1), (0, 1, 0), (1, 1, 0), (2, 0, 1), (2, 1, 0)}.Select(Function(x) Id("INSERT INTO dbo.Article (idMod, idCoul, idTail, dernierPA) VALUES (@p0, @p1, @p2, 9)", m(x.Item1), coul(x.Item2), tail(x.Item3))).ToArray()
        ' These are the three articles that have sales inside February, in the order that
        ' SansCumul and the PHL export expect.
        j.aR38 = a(0) : j.aN38 = a(2) : j.bN38 = a(3)
        ' Position in this array names the parameter in the inserts below. @p0 is Mag N and @p1 is
        ' Mag S. @p2 to @p6 are articles a(0) to a(4). @p7 to @p9 are Botte, Sandale and Pull.
        ' @p10 is the seller and @p11 is the client.
        Dim p As Object() = {j.m1, j.m2, a(0), a(1), a(2), a(3), a(4), m(0), m(1), m(2), vend, j.client}
        ' Botte stock is 6 + 2 in Mag N plus 3 in Mag S, making 11 at cost 40. Sandale has 5 at
        ' 15. Pull rouge 40 has 4. Pull noir 38 gets no stock row.
        Exec("INSERT INTO dbo.StockMag (idMag, idArt, quantite, prixAchatMoy, prixVente) VALUES (@p0, @p2, 6, 40, 100), (@p0, @p3, 2, 40, 100), (@p1, @p4, 3, 40, 100), (@p1, @p5, 5, 15, 35), (@p0, @p6, 4, 20, 50)", p)
        ' In January, Botte gets 10 + 4 - 2 = 18 at 40, plus the 6 in Mag S. The -2 line is what
        ' Retrocessions shows as a separate column. The December purchase of 7 only counts once
        ' the purchase period starts on 1 December, giving 25.
        Exec("INSERT INTO dbo.StatAchat (idMag, idArt, idMod, date, quantite, prixAchat, prixVente) VALUES (@p0, @p2, @p7, '2024-01-05', 10, 40, 100), (@p0, @p3, @p7, '2024-01-05', 4, 40, 100), (@p1, @p4, @p7, '2024-01-12', 6, 40, 100), " &
             "(@p0, @p2, @p7, '2024-01-25', -2, 40, 100), (@p1, @p5, @p8, '2024-01-20', 8, 15, 35), (@p0, @p6, @p9, '2024-01-28', 5, 20, 50), (@p0, @p2, @p7, '2023-12-20', 7, 40, 100)", p)
        ' In February, Mag N sells 3 Botte at 90 with discount 10, with a seller and no client.
        ' Mag S sells 3 Botte at 100 with the seller and the client, and 2 Sandale at 35 with
        ' neither. The March sale of 9 counts only when the sale period reaches the end of March,
        ' giving 15.
        Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente, idVendeur, idClient, remise) VALUES (@p0, @p2, @p7, '2024-02-03', '1000', 3, 40, 90, @p10, NULL, 10), " &
             "(@p1, @p4, @p7, '2024-02-10', '1500', 3, 40, 100, @p10, @p11, 0), (@p1, @p5, @p8, '2024-02-11', '1600', 2, 15, 35, NULL, NULL, 0), (@p0, @p2, @p7, '2024-03-15', '1000', 9, 40, 100, NULL, NULL, 0)", p)
        ' The selector is refreshed first so that it knows the stores inserted above; only then
        ' can it select them.
        gMagSelector.Refresh()
        gMagSelector.SetSelection({j.m1, j.m2})
        Return j
    End Function

#Region "Driving the screen"
    ''' <summary>
    ''' This state is shared across the whole run. reponses holds the pending dialog handlers, tried
    ''' in order. messages collects the texts of message boxes and any handler errors. vus holds
    ''' forms already answered, so a form left open is never handed to a second handler on a later
    ''' tick.
    ''' </summary>
    Private Shared ReadOnly reponses As New List(Of Func(Of Form, Boolean)), messages As New List(Of String), vus As New HashSet(Of Form)

    ''' <summary>
    ''' Opens the screen as the menu does, purchases over January and sales over February, runs act once it is
    ''' shown, then closes it. The dialogs it opens go to the handlers given before; message boxes are noted.
    ''' </summary>
    Private Shared Sub Ecran(type As TypeStatEnum, act As Action(Of frmStatRecherche))
        ' An exception thrown inside Shown would be raised within the modal loop, outside the
        ' test. It is therefore captured here and rethrown after the dialog ends, keeping its
        ' original stack.
        Dim err As ExceptionDispatchInfo = Nothing
        ' messages is cleared when a screen opens, not when it closes, so a test can still read
        ' the messages after Ecran returns.
        messages.Clear()
        ' The timer ticks inside the modal loops of the screen and of every dialog that act opens.
        ' It is this that lets Repondre answer a dialog while act is blocked on a click.
        Using frm As New frmStatRecherche, t As New Timer With {.Interval = 100}
            AddHandler t.Tick, AddressOf Repondre
            ' Setting the dates after Shown overrides whatever default the screen sets while it
            ' loads. Each test therefore starts from January purchases and February sales.
            AddHandler frm.Shown, Sub()
                Try
                    t.Start()
                    C(Of ucDateRange)(frm, "ucDateASel").InitValues(#1/1/2024#, #1/31/2024#)
                    C(Of ucDateRange)(frm, "ucDateVSel").InitValues(#2/1/2024#, #2/29/2024#)
                    act(frm)
                Catch ex As Exception
                    err = ExceptionDispatchInfo.Capture(ex)
                End Try
                ' Closing the form ends ShowDialog, whether act finished or threw.
                frm.Close()
            End Sub
            frm.ShowDialog(type)
        End Using
        ' Handlers never matched are dropped so they cannot answer a dialog of the next screen.
        ' Handlers meant for this screen must therefore be added before Ecran or inside act.
        reponses.Clear()
        err?.Throw()
    End Sub

    Private Shared Sub Repondre(sender As Object, e As EventArgs)
        ' The open forms are copied with ToList before anything is closed, because closing a form
        ' changes Application.OpenForms during the loop.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not vus.Contains(x)).ToList()
            ' Both the application's own message box and Mono's MessageBoxForm, recognised by type
            ' name, are read and closed. The text recorded is their labels joined by spaces.
            If TypeOf f Is frmMessageBox OrElse f.GetType().Name = "MessageBoxForm" Then
                vus.Add(f)
                messages.Add(String.Join(" ", f.Controls.OfType(Of Label).Select(Function(l) l.Text)))
                f.Close()
            Else
                Try
                    ' The first handler that accepts the form wins. It is removed, so each queued
                    ' handler answers exactly one dialog. A handler that returns False, like the
                    ' one from Apercu, stays queued and sees every later form.
                    Dim r = reponses.FirstOrDefault(Function(x) x(f))
                    If r IsNot Nothing Then vus.Add(f) : reponses.Remove(r)
                Catch ex As Exception
                    ' A handler that throws, for example when Choisir finds no matching line, has
                    ' its error noted and its form closed, so the modal loop cannot wait forever.
                    messages.Add(ex.ToString())
                    f.Close()
                End Try
            End If
        Next
    End Sub

    ''' <summary>The next dialog of type T that opens is given to act.</summary>
    Private Shared Sub Repondre(Of T As Form)(act As Action(Of T))
        ' The type test lets the main screen, which is visible at every tick, pass through without
        ' being touched.
        reponses.Add(Function(f)
            If TypeOf f IsNot T Then Return False
            act(DirectCast(f, T))
            Return True
        End Function)
    End Sub

    ''' <summary>The next list (frmList) chooses its line that starts with texte.</summary>
    Private Shared Sub Choisir(texte As String)
        Repondre(Of frmList)(Sub(f)
            Dim l = f.Controls.OfType(Of ListBox)().Single()
            ' The first line whose display text starts with texte is chosen. First throws when no
            ' line matches, and Repondre then notes the error.
            l.SelectedIndex = Enumerable.Range(0, l.Items.Count).First(Function(i) l.GetItemText(l.Items(i)).StartsWith(texte))
            f.AcceptButton.PerformClick()
        End Sub)
    End Sub

    ''' <summary>The next save dialog (Mono's) saves as fichier.</summary>
    Private Shared Sub Enregistrer(fichier As String)
        reponses.Add(Function(f)
            ' Mono's save dialog is recognised by its type name. The file name goes into its
            ' second combo box, and its second button saves.
            If f.GetType().Name <> "DialogForm" Then Return False
            f.Controls.OfType(Of ComboBox)().ElementAt(1).Text = fichier
            f.Controls.OfType(Of Button)().ElementAt(1).PerformClick()
            Return True
        End Function)
    End Sub

    ''' <summary>The next store list of the selector keeps only the stores given, then OK.</summary>
    Private Shared Sub Magasins(ParamArray ids() As Integer)
        reponses.Add(Function(f)
            Dim l = f.Controls.OfType(Of CheckedListBox)().FirstOrDefault()
            ' Only a form whose type is exactly Form and that holds a checked list is accepted.
            ' The main screen and the named dialogs fail this test.
            If f.GetType() IsNot GetType(Form) OrElse l Is Nothing Then Return False
            For i = 0 To l.Items.Count - 1
                ' Each store is ticked only if its ID is among ids, so calling Magasins() with no
                ' ids unticks every store. Refus relies on that.
                l.SetItemChecked(i, ids.Contains(DirectCast(l.Items(i), ListItem).ID))
            Next
            f.AcceptButton.PerformClick()
            Return True
        End Function)
    End Sub

    ''' <summary>
    ''' The document of the next print preview, line by line (texts, and table rows with cells joined by |). The
    ''' preview is closed at each tick until it is gone: under Mono it may ignore a close while it loads.
    ''' </summary>
    Private Shared Function Apercu() As List(Of String)
        ' The list is returned empty and filled at a later tick, once the preview exists. Callers
        ' read it after Ecran returns.
        Dim lignes As New List(Of String)
        reponses.Add(Function(f)
            Dim p = TryCast(f, PrintPreviewDialog)
            ' The body is read only the first time a preview is seen. The check on lignes.Count
            ' stops a preview that is still open on later ticks from adding its lines twice.
            For Each o In If(p Is Nothing OrElse lignes.Count > 0, New List(Of RenderObject), DirectCast(p.Document, C1PrintDocument).Body.Children)
                If TypeOf o Is RenderText Then lignes.Add(DirectCast(o, RenderText).Text)
                Dim tb = TryCast(o, RenderTable)
                ' When o is not a table, the range ends at -1 and the loop body never runs. A
                ' table gives one line per row, with cells joined by |.
                For r = 0 To If(tb Is Nothing, -1, tb.Rows.Count - 1)
                    lignes.Add(String.Join("|", Enumerable.Range(0, tb.Cols.Count).Select(Function(c) tb.Cells(r, c).Text)))
                Next
            Next
            p?.Close()
            ' Returning False keeps this handler queued, so it goes on closing the preview at each
            ' tick until Ecran clears it.
            Return False
        End Function)
        Return lignes
    End Function

    Private Shared Function C(Of T As Control)(f As Form, nom As String) As T
        ' The search recurses into nested containers and takes the first control with that name.
        ' It throws when no control has that name.
        Return DirectCast(f.Controls.Find(nom, True)(0), T)
    End Function

    ''' <summary>
    ''' The search button refills the same fgResult grid each time. A grid reference taken before a
    ''' new search therefore sees the new rows.
    ''' </summary>
    Private Shared Function Cherche(f As Form) As C1FlexGrid
        C(Of Button)(f, "btSearch").PerformClick()
        Return C(Of C1FlexGrid)(f, "fgResult")
    End Function

    ''' <summary>A command of the status bar menu or of its column submenu.</summary>
    Private Shared Sub Menu(f As Form, texte As String)
        ' The menu commands are the drop-down items of the status bar. The next line adds one
        ' level deeper, the column submenu, and clicks the first item whose text matches exactly.
        Dim m = C(Of StatusStrip)(f, "C1StatusBar1").Items.OfType(Of ToolStripDropDownItem)().SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripItem)())
        m.Concat(m.OfType(Of ToolStripDropDownItem)().SelectMany(Function(s) s.DropDownItems.OfType(Of ToolStripItem)())).First(Function(i) i.Text = texte).PerformClick()
    End Sub

    Private Shared Function Lignes(g As C1FlexGrid) As List(Of Row)
        ' Node rows, meaning the subtotals and the row that the tests read as the total, are left
        ' out. With three models bought, Lignes counts 3.
        Return Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed).Select(Function(r) g.Rows(r)).Where(Function(r) Not r.IsNode).ToList()
    End Function

    ''' <summary>The data (or node) row whose columns, by title, start with the texts given as "title=text".</summary>
    Private Shared Function Ligne(g As C1FlexGrid, ParamArray crit() As String) As Row
        ' A first criterion of "noeud" asks for a node row and is not itself a column test.
        Dim noeud = crit(0) = "noeud"
        ' The search starts one row below the fixed rows, which passes the total row. Single
        ' throws when no row or more than one row matches. With store detail, "Modèle=Botte" alone
        ' matches two rows, so a Magasin criterion is added.
        Return Enumerable.Range(g.Rows.Fixed + 1, g.Rows.Count - g.Rows.Fixed - 1).Select(Function(r) g.Rows(r)).Single(
            Function(r) r.IsNode = noeud AndAlso crit.Skip(If(noeud, 1, 0)).All(Function(x) g.GetDataDisplay(r.Index, g.Cols(x.Split("="c)(0)).Index).StartsWith(x.Split("="c)(1))))
    End Function

    Private Shared Function V(r As Row, col As Integer) As Decimal
        ' An empty cell reads as 0, and the value is rounded to two places so that ratios compare
        ' exactly: 570 / 240 = 2.375 becomes 2.38. Asserts that need a real empty cell read the
        ' raw cell instead.
        Return Math.Round(CDec(If(r(col), 0D)), 2)
    End Function

    Private Shared Function Vs(r As Row, ParamArray cols() As Integer) As Decimal()
        Return cols.Select(Function(c) V(r, c)).ToArray()
    End Function
#End Region

    <Fact>
    Public Sub QuatreTypes_SurLeursPeriodesLesMagasinsChoisisEtLeFiltreProduit()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Achats, Sub(f)
            Dim g = Cherche(f)
            Assert.Equal(3, Lignes(g).Count)
            ' 10 + 4 + 6 - 2 at 40, sale price 100; first and last purchase, last received.
            Dim b = Ligne(g, "Modèle=Botte")
            ' 720 = 18 × 40 and 1800 = 18 × 100, so the margin 1800 / 720 is 2.5.
            Assert.Equal({18D, 40D, 720D, 1800D, 2.5D, 6D}, Vs(b, 14, 20, 21, 22, 23, 26))
            Assert.Equal({#1/5/2024#, #1/25/2024#}, {CDate(b(24)), CDate(b(25))})
            ' The total is 31 = 18 + 8 + 5. Its P.A. total is 720 + 8 × 15 + 5 × 20 = 940.
            Assert.Equal({31D, 940D}, Vs(g.Rows(2), 14, 21))
        End Sub)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            ' 3 at 90 (discount 10 each) and 3 at 100, bought at 40, VAT 20 %.
            Assert.Equal({6D, 95D, 570D, 240D, 2.38D, 30D, 475D, 235D}, Vs(Ligne(g, "Modèle=Botte"), 16, 27, 28, 29, 30, 31, 33, 34))
            ' 58.33 = 70 / 1.2.
            Assert.Equal({2D, 70D, 58.33D}, Vs(Ligne(g, "Modèle=Sandale"), 16, 28, 33))
            Assert.Equal({8D, 640D}, Vs(g.Rows(2), 16, 28))
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.f2
            ' With supplier Fourn B, the first row after the total is Sandale. g still refers to
            ' the grid that was just refilled.
            Assert.Equal("Sandale", Cherche(f)(3, g.Cols("Modèle").Index))
            Assert.Single(Lignes(g))
        End Sub)
        Ecran(TypeStatEnum.AchatsVentes, Sub(f)
            Dim g = Cherche(f)
            ' On the purchase basis, all three bought models are rows. Botte's ratio is 6 sold /
            ' 18 bought = 0.33, and Pull, never sold, keeps an empty sold cell.
            Assert.Equal(3, Lignes(g).Count)
            Assert.Equal({18D, 6D, 0.33D}, Vs(Ligne(g, "Modèle=Botte"), 14, 16, 19))
            Assert.Null(Ligne(g, "Modèle=Pull")(16))
        End Sub)
        Ecran(TypeStatEnum.VentesAchats, Sub(f)
            Dim g = Cherche(f)
            ' On the sale basis, only the two models sold in February are rows. Sandale's ratio is
            ' 2 / 8 = 0.25.
            Assert.Equal(2, Lignes(g).Count)
            Assert.Equal({2D, 8D, 0.25D}, Vs(Ligne(g, "Modèle=Sandale"), 16, 14, 19))
        End Sub)
    End Sub

    <Fact>
    Public Sub SansCumul_UneLigneParArticle()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            C(Of CheckBox)(f, "chkNoCumul").Checked = True
            Dim g = Cherche(f)
            ' Column 0 holds the article id, one row per article sold.
            Assert.Equal({j.aR38, j.aN38, j.bN38}, Lignes(g).Select(Function(r) CLng(r(0))))
            Dim n = Lignes(g)(1)
            Assert.Equal({"Botte", "Noir", "38"}, {CStr(n(6)), CStr(n(7)), CStr(n(8))})
            ' Botte noire 38 sold 3 at 100 in Mag S.
            Assert.Equal({3D, 300D}, Vs(n, 16, 28))
            Assert.True(g.Cols("Couleur").Visible AndAlso g.Cols("Taille").Visible)
        End Sub)
    End Sub

    <Fact>
    Public Sub DetailMagasin_UneLigneParMagasinSousLeTotalDuModele()
        NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            C(Of CheckBox)(f, "chkDetailMag").Checked = True
            Dim g = Cherche(f)
            Assert.True(g.Cols("Magasin").Visible)
            ' Mag N sold 3 at 90 and Mag S sold 3 at 100. The model's node adds them to 6 and 570
            ' and recomputes the unit price as 570 / 6 = 95.
            Assert.Equal({3D, 270D}, Vs(Ligne(g, "Modèle=Botte", "Magasin=Mag N"), 16, 28))
            Assert.Equal({3D, 300D}, Vs(Ligne(g, "Modèle=Botte", "Magasin=Mag S"), 16, 28))
            Assert.Equal({6D, 570D, 95D}, Vs(Ligne(g, "noeud", "Modèle=Botte"), 16, 28, 27))
            ' Three data rows: Botte in each store, and Sandale in Mag S.
            Assert.Equal(3, Lignes(g).Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub Groupements_SousTotauxParFournisseurPuisParCategorieEtFournisseur()
        NewJeu()
        Ecran(TypeStatEnum.Achats, Sub(f)
            Dim g = Cherche(f)
            ' Each node: its caption (supplier names less their unique end) and its bought quantity.
            Dim noeuds = Function() Enumerable.Range(3, g.Rows.Count - 3).Where(Function(r) g.Rows(r).IsNode).Select(
                Function(r)
                    Dim t = g.GetDataDisplay(r, 0) & g.GetDataDisplay(r, 1)
                    ' The node's caption is built from its first two columns. A supplier caption
                    ' is cut to its first seven characters, so a suffix that changes from run to
                    ' run drops out of the compared text.
                    Return If(t.StartsWith("Fourn"), t.Substring(0, 7), t) & "=" & CInt(g(r, 14))
                End Function).ToList()
            Dim cb = C(Of ComboBox)(f, "cbGroupement")
            cb.SelectedIndex = 1
            ' Grouping index 1 subtotals by supplier: Fourn A has Botte 18 + Pull 5 = 23, and
            ' Fourn B has Sandale 8.
            Assert.Equal({"Fourn A=23", "Fourn B=8"}, noeuds())
            cb.SelectedIndex = 4
            ' Grouping index 4 nests suppliers under categories. Chaussures is 18 + 8 = 26, and
            ' Vêtements holds only Pull.
            Assert.Equal({"Chaussures=26", "Fourn A=18", "Fourn B=8", "Vêtements=5", "Fourn A=5"}, noeuds())
            ' The node recomputes its ratios: (720 + 120) / 26 at the unit purchase price.
            Assert.Equal({26D, 840D, 32.31D}, Vs(g.Rows(3), 14, 21, 20))
            cb.SelectedIndex = 0
            ' Index 0 leaves no nodes below the total row.
            Assert.Empty(noeuds())
        End Sub)
    End Sub

    <Fact>
    Public Sub TypeDeVente_HorsGCGCClientsEtUnClient()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim mode = C(Of ucGCFilter)(f, "UcGCFilter1").Controls.OfType(Of ComboBox)().Single()
            mode.SelectedIndex = 1
            Dim g = Cherche(f)
            ' Mode 1 keeps the two sales without a client: Botte in Mag N at 90, and Sandale.
            Assert.Equal({3D, 270D}, Vs(Ligne(g, "Modèle=Botte"), 16, 28))
            Assert.Equal(2, Lignes(g).Count)
            mode.SelectedIndex = 2
            ' Mode 2 keeps only the Mag S Botte sale, which has the client.
            Assert.Equal({3D, 300D}, Vs(Lignes(Cherche(f)).Single(), 16, 28))
            mode.SelectedIndex = 4
            Assert.Empty(Lignes(Cherche(f)))
            mode.SelectedIndex = 3
            ' The list line is found from the client's raison_sociale read from the database, and
            ' the handler is queued before the click that opens the list.
            Choisir(CStr(Exec("SELECT raison_sociale FROM dbo.FournMag WHERE id = @p0", j.client)))
            C(Of Button)(f, "btClient").PerformClick()
            Assert.StartsWith("Client K", C(Of Label)(f, "lblClients").Text)
            Assert.Equal({3D, 300D}, Vs(Lignes(Cherche(f)).Single(), 16, 28))
        End Sub)
        ' Purchases per store stay whole beside the client's sales.
        Ecran(TypeStatEnum.AchatsVentes, Sub(f)
            C(Of CheckBox)(f, "chkDetailMag").Checked = True
            C(Of ucGCFilter)(f, "UcGCFilter1").Controls.OfType(Of ComboBox)().Single().SelectedIndex = 3
            Choisir(CStr(Exec("SELECT raison_sociale FROM dbo.FournMag WHERE id = @p0", j.client)))
            C(Of Button)(f, "btClient").PerformClick()
            Dim g = Cherche(f)
            ' Mag S bought 6 and sold 3 Botte to the client. Mag N keeps its 12 Botte purchases
            ' but has an empty sold cell. There are four rows: Botte in each store, Sandale in Mag
            ' S, and Pull in Mag N.
            Assert.Equal({6D, 3D}, Vs(Ligne(g, "Modèle=Botte", "Magasin=Mag S"), 14, 16))
            Assert.Null(Ligne(g, "Modèle=Botte", "Magasin=Mag N")(16))
            Assert.Equal(4, Lignes(g).Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub UnVendeur_SesVentesSeules()
        Dim j = NewJeu()
        ' Only Mag S is selected before opening. That leaves Botte (3) and Sandale (2), and only
        ' the Botte sale has the seller.
        gMagSelector.SetSelection({j.m2})
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Assert.Equal(2, Lignes(Cherche(f)).Count)
            Choisir("Jean Dupont")
            C(Of Button)(f, "btVendeur").PerformClick()
            Assert.Equal("Jean Dupont", C(Of Label)(f, "lblVendeur").Text)
            Dim r = Lignes(Cherche(f)).Single()
            Assert.Equal({3D, 300D}, Vs(r, 16, 28))
            ' Once a seller is chosen, the client-type filter is disabled.
            Assert.False(C(Of Control)(f, "UcGCFilter1").Enabled)
            ' The detail print shows the seller's sales beside the stock.
            Menu(f, "Stocks")
            Dim doc = Apercu()
            ' Handlers are matched by type, and Apercu's handler never accepts a form, so both
            ' handlers can be queued in any order before the click.
            Repondre(Of frmPrintStatDetOpt)(Sub(o) C(Of Button)(o, "btOK").PerformClick())
            C(Of Button)(f, "btPrintDetail").PerformClick()
            Assert.Contains("Vendeur: Jean Dupont", doc)
            Assert.Equal({"Taille/Couleur|Total|Noir", "Total|3|3", "38|3|3"}, doc.Skip(doc.IndexOf("Modèle : Botte (REF-Botte)") + 2).Take(3))
        End Sub)
    End Sub

    <Fact>
    Public Sub ArticlesNonVendus_AvecOuSansStock()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.f1
            C(Of CheckBox)(f, "chkArticlesNonVendus").Checked = True
            Dim g = Cherche(f)
            ' Botte rouge 40 (2 in stock at 40, sold 100), Pull rouge 40 (4 at 20, 50), Pull noir 38 (none, last P.A. 9).
            Assert.Equal({"Botte2", "Pull4", "Pull0"}, Lignes(g).Select(Function(r) r(6).ToString() & CInt(r(16))))
            ' For Botte rouge 40: 80 = 2 × 40 and 200 = 2 × 100.
            Assert.Equal({40D, 80D, 100D, 200D}, Vs(Lignes(g)(0), 20, 21, 27, 28))
            Assert.Equal({"Stock", "P. Total"}, {g(1, 16), g(1, 28)})
            C(Of CheckBox)(f, "chkArticlesNonVendusAvecStocks").Checked = True
            ' Keeping only unsold articles with stock drops Pull noir 38.
            Assert.Equal(2, Lignes(Cherche(f)).Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub Retrocessions_EnColonneAPart()
        NewJeu()
        Ecran(TypeStatEnum.Achats, Sub(f)
            Assert.False(Cherche(f).Cols(15).Visible)
            C(Of CheckBox)(f, "chkStatAExcludeRetro").Checked = True
            Dim g = Cherche(f)
            Assert.True(g.Cols(15).Visible)
            ' Excluding the retrocession makes the purchases 10 + 4 + 6 = 20. The -2 goes to its
            ' own column, and the unit price becomes 720 / 20 = 36.
            Assert.Equal({20D, -2D, 36D}, Vs(Ligne(g, "Modèle=Botte"), 14, 15, 20))
            Assert.Equal(-2D, V(g.Rows(2), 15))
        End Sub)
    End Sub

    <Fact>
    Public Sub StocksEtSemainesDeVente()
        NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            ' Stock 11 worth 440 at cost, sold at 100; 6 sold over the 4 weeks of February: 7.33 weeks.
            Assert.Equal({11D, 440D, 100D, 7.33D}, Vs(Ligne(g, "Modèle=Botte"), 17, 37, 38, 18))
            Assert.Equal({5D, 75D, 35D, 10D}, Vs(Ligne(g, "Modèle=Sandale"), 17, 37, 38, 18))
            ' Pull has stock but no February sale, so the total stock is 11 + 5.
            Assert.Equal(16D, V(g.Rows(2), 17))
        End Sub)
    End Sub

    <Fact>
    Public Sub MenuDesColonnes_MontreEtGardeLesGroupes()
        NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            Assert.False(g.Cols(17).Visible OrElse g.Cols(18).Visible OrElse g.Cols(33).Visible)
            Menu(f, "Stocks")
            Menu(f, "Semaines de stock")
            Menu(f, "C.A. HT")
            ' The three commands show six columns between them.
            Assert.True({17, 18, 33, 34, 37, 38}.All(Function(c) g.Cols(c).Visible))
            ' The chosen columns are still shown after a new search.
            Assert.True({17, 18, 33}.All(Function(c) Cherche(f).Cols(c).Visible))
        End Sub)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            ' On the second opening the columns come back from the options that the first screen
            ' saved. Stocks then hides both 17 and 18.
            Assert.True(g.Cols(17).Visible AndAlso g.Cols(33).Visible)
            Menu(f, "Stocks")
            Assert.False(g.Cols(17).Visible OrElse g.Cols(18).Visible)
        End Sub)
    End Sub

    <Fact>
    Public Sub FiltreApresRecherche_ParFournisseur()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Achats, Sub(f)
            Dim g = Cherche(f)
            Repondre(Of frmRecherchePostFilter)(Sub(p)
                Dim l = p.Controls(0).Controls.OfType(Of CheckedListBox)().First()
                l.SetItemChecked(Enumerable.Range(0, l.Items.Count).First(Function(i) DirectCast(l.Items(i), ListItem).ID = j.f1), True)
                p.AcceptButton.PerformClick()
            End Sub)
            C(Of Button)(f, "btPostFilter").PerformClick()
            ' Ticking Fourn A hides the Sandale row rather than removing it, so only visible rows
            ' are compared.
            Assert.Equal({"Botte", "Pull"}, Lignes(g).Where(Function(r) r.Visible).Select(Function(r) CStr(r(g.Cols("Modèle").Index))))
            ' The total is recomputed over visible rows: 18 + 5 = 23.
            Assert.Equal(23D, V(g.Rows(2), 14))
        End Sub)
    End Sub

    <Fact>
    Public Sub Impression_TitrePeriodeMagasinsEtGrille()
        NewJeu()
        ' The preview handler is queued before the screen opens, and the document is read after it
        ' closes.
        Dim doc = Apercu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Cherche(f)
            C(Of Button)(f, "btPrint").PerformClick()
        End Sub)
        Assert.Equal("Edition des statistiques vente", doc(0))
        Assert.Contains("Plage de date: 01/02/2024 au 29/02/2024", doc)
        Assert.Contains(doc, Function(l) l.StartsWith("Mag N") AndAlso l.Contains(", Mag S"))
        ' The cells, in order, are quantity 6, P.A. unit 40, P.A. total 240, P.V. unit 95, sales
        ' 570 and discount 30.
        Assert.Contains(doc, Function(l) l.StartsWith("Fourn A") AndAlso l.EndsWith("|Chaussures|Bottes|Botte|6|40,00|240,00|95,00|570,00|30,00"))
        ' The total row leaves P.A. unit blank. 270 = 240 + 2 × 15, and 80 = 640 / 8.
        Assert.Contains("Total||||8||270,00|80,00|640,00|30,00", doc)
    End Sub

    <Fact>
    Public Sub ImpressionDetaillee_UneGrilleCouleurTailleParModele()
        NewJeu()
        Dim doc = Apercu()
        Repondre(Of frmPrintStatDetOpt)(Sub(o)
            C(Of CheckBox)(o, "chkDetailMag").Checked = True
            C(Of Button)(o, "btOK").PerformClick()
        End Sub)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Cherche(f)
            C(Of Button)(f, "btPrintDetail").PerformClick()
        End Sub)
        Dim i = doc.IndexOf("Modèle : Botte (REF-Botte)")
        ' The second line after the model heading is the colour header. Botte sold 3 noir and 3
        ' rouge, all in size 38.
        Assert.Equal({"Taille/Couleur|Total|Noir|Rouge", "Total|6|3|3", "38|6|3|3"}, doc.Skip(i + 2).Take(3))
        ' The two lines after the grid are per store. Each is cut to its first five characters
        ' plus its cells, so Mag N sold 3 rouge and Mag S sold 3 noir.
        Assert.Equal({"Mag N", "|3||3", "Mag S", "|3|3|"}, doc.Skip(i + 5).Take(2).SelectMany(Function(l) {l.Substring(0, 5), l.Substring(l.IndexOf("|"))}))
        Assert.Contains("Modèle : Sandale (REF-Sandale)", doc)
        ' Compared with purchases, sales and stock, on the purchase basis.
        doc = Apercu()
        Repondre(Of frmPrintStatDetOpt)(Sub(o)
            C(Of RadioButton)(o, "rbCompare").Checked = True
            C(Of Button)(o, "btOK").PerformClick()
        End Sub)
        Ecran(TypeStatEnum.AchatsVentes, Sub(f)
            Cherche(f)
            C(Of Button)(f, "btPrintDetail").PerformClick()
        End Sub)
        i = doc.IndexOf("Modèle : Botte (REF-Botte)")
        ' In compare mode, each size lists purchases, sales and stock by colour. For size 38,
        ' purchases are 14 = 6 noir + 8 rouge (10 - 2). Size 40 has only the 4 rouge bought.
        Assert.Equal({"38|||", "Achat|14|6|8", "Vente|6|3|3", "Stock|0|0|0", "40|||", "Achat|4||4", "Vente|||"}, doc.Skip(i + 3).Take(7))
    End Sub

    <Fact>
    Public Sub ExportPHL_UneLigneParArticleVendu()
        Dim j = NewJeu()
        Dim fichier = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".phl")
        Enregistrer(fichier)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            C(Of CheckBox)(f, "chkNoCumul").Checked = True
            Cherche(f)
            Menu(f, "Exporter en PHL")
        End Sub)
        ' The file gets one line per article: id;quantity sold.
        Assert.Equal({j.aR38 & ";3", j.aN38 & ";3", j.bN38 & ";2"}, File.ReadAllLines(fichier))
        Assert.Contains(messages, Function(m) m.StartsWith("3 article(s) exporté(s)"))
    End Sub

    <Fact>
    Public Sub ExportDetailMagasins_QuantitesParMagasin()
        Dim j = NewJeu()
        Dim fichier = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
        Enregistrer(fichier)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            C(Of CheckBox)(f, "chkNoCumul").Checked = True
            Cherche(f)
            Menu(f, "Export détail magasins")
        End Sub)
        Dim l = File.ReadAllLines(fichier)
        ' Written in the system's code page, UTF-8 in the fr_FR.UTF-8 locale.
        Assert.Equal("Code Syvoza;EAN;Fournisseur;Modèle;Categ;Sous categ;Couleur;Taille;Observation;Critère;Stocks;P.V.M.;P.V.T.;Qtt V.;MN;MS;Référence", l(0))
        ' One header line and one line for each of the three articles sold.
        Assert.Equal(4, l.Length)
        ' Botte rouge 38: 6 in stock, 3 sold at 90 in Mag N, none in Mag S.
        Assert.StartsWith(j.aR38 & ";;Fourn A", l(1))
        ' Stock 6, P.V. 90 and 270 = 3 × 90; the 3 sold are all in Mag N.
        Assert.EndsWith(";Botte;Chaussures;Bottes;Rouge;38;""obs"";;6,00;90;270;3,00;3,00;0;""REF-Botte""", l(1))
        ' Sandale noire 38: 5 in stock, 2 sold at 35, all in Mag S.
        Assert.EndsWith(";Noir;38;""obs"";;5,00;35;70;2,00;0;2,00;""REF-Sandale""", l(3))
        Assert.Contains(messages, Function(m) m.StartsWith("Fin de la procédure."))
    End Sub

    <Fact>
    Public Sub Zoom_OuvreLaConsultationDuModele()
        NewJeu()
        Dim titre As String = Nothing, cellules As String() = Nothing
        Repondre(Of frmStatConsult)(Sub(sc)
            titre = sc.Text
            Dim d = C(Of C1FlexGrid)(sc, "fgDetail")
            cellules = {d.GetDataDisplay(1, 1), d.GetDataDisplay(2, 0), d.GetDataDisplay(2, 1)}
            sc.Close()
        End Sub)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            Dim r = Ligne(g, "Modèle=Botte").Index
            g.Select(r, 0)
            ' The double click is driven through frmBaseGrid's non-public DoubleClickGrid, on the
            ' selected Botte row.
            GetType(frmBaseGrid).GetMethod("DoubleClickGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {r, 0})
        End Sub)
        Assert.Equal("Statistiques Vente - Détail modèle - Quantités vendues", titre)
        ' The detail grid of the zoom shows 6 as its total and 6 for size 38.
        Assert.Equal({"6", "38", "6"}, cellules)
    End Sub

    ''' <summary>A miscellaneous sale (model 0, article 0) in Mag N: 1 at 25, bought at 10.</summary>
    Private Shared Sub VenteDiverse(j As Jeu)
        ' Model and article ids are both 0, with no seller or client. The search shows this sale
        ' as a Divers row.
        Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente, remise) VALUES (@p0, 0, 0, '2024-02-05', '1100', 1, 10, 25, 0)", j.m1)
    End Sub

    ''' <summary>The Divers row has no colour grid: the detailed print goes past it, its zoom opens empty.</summary>
    <Fact>
    Public Sub VentesDiverses_ImpressionDetailleeEtZoom()
        Dim j = NewJeu()
        VenteDiverse(j)
        Dim doc = Apercu(), titre As String = Nothing
        Repondre(Of frmPrintStatDetOpt)(Sub(o) C(Of Button)(o, "btOK").PerformClick())
        Repondre(Of frmStatConsult)(Sub(sc)
            titre = sc.Text
            sc.Close()
        End Sub)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            Dim g = Cherche(f)
            C(Of Button)(f, "btPrintDetail").PerformClick()
            Dim r = Ligne(g, "Modèle=Divers").Index
            g.Select(r, 0)
            GetType(frmBaseGrid).GetMethod("DoubleClickGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {r, 0})
        End Sub)
        Assert.Contains("Modèle : Botte (REF-Botte)", doc)
        Assert.Equal("Statistiques Vente - Détail modèle - Quantités vendues", titre)
    End Sub

    ''' <summary>The total's margin leaves out the miscellaneous sales of its own search only.</summary>
    <Fact>
    Public Sub MargeDuTotal_SansLesVentesDiversesDUneRechercheAnterieure()
        Dim j = NewJeu()
        VenteDiverse(j)
        Ecran(TypeStatEnum.Ventes, Sub(f)
            ' (665 - 25) / (280 - 10), then Sandale alone: 70 / 30.
            Assert.Equal(2.37D, V(Cherche(f).Rows(2), 30))
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.f2
            ' After the supplier filter only Sandale is left, and 70 / 30 = 2.33. This is checked
            ' so that the first search's 25 and 10 are not removed a second time.
            Assert.Equal(2.33D, V(Cherche(f).Rows(2), 30))
        End Sub)
    End Sub

    <Fact>
    Public Sub PeriodesEtMagasins_LimitentLesLignes()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.AchatsVentes, Sub(f)
            Assert.Equal({18D, 6D}, Vs(Ligne(Cherche(f), "Modèle=Botte"), 14, 16))
            C(Of ucDateRange)(f, "ucDateASel").StartDate(#12/1/2023#)
            ' Starting the purchases on 1 December adds the purchase of 7: 18 + 7 = 25.
            Assert.Equal({25D, 6D}, Vs(Ligne(Cherche(f), "Modèle=Botte"), 14, 16))
            C(Of ucDateRange)(f, "ucDateVSel").EndDate(#3/31/2024#)
            ' Extending the sales to the end of March adds the 9 sold: 6 + 9 = 15.
            Assert.Equal({25D, 15D}, Vs(Ligne(Cherche(f), "Modèle=Botte"), 14, 16))
            Magasins(j.m2)
            ' The first button of elemSel opens the store list that Magasins answers.
            C(Of Control)(f, "elemSel").Controls.OfType(Of Button)().First().PerformClick()
            Dim g = Cherche(f)
            ' Mag S alone bought 6 Botte and sold 3, with Botte and Sandale as its only rows.
            Assert.Equal({6D, 3D}, Vs(Ligne(g, "Modèle=Botte"), 14, 16))
            Assert.Equal(2, Lignes(g).Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub Refus_SelectionVideVendeurAbsentArticleInconnu()
        Dim j = NewJeu()
        Ecran(TypeStatEnum.Ventes, Sub(f)
            ' A store list validated with no store ticked leaves the selection as it was.
            Magasins()
            C(Of Control)(f, "elemSel").Controls.OfType(Of Button)().First().PerformClick()
            Assert.Equal({j.m1, j.m2}.OrderBy(Function(x) x), gMagSelector.SelectedElemListOfInt.OrderBy(Function(x) x))
            Assert.Equal(6D, V(Ligne(Cherche(f), "Modèle=Botte"), 16))
            ' Mag N alone in March: its only sale has no seller.
            Magasins(j.m1)
            C(Of Control)(f, "elemSel").Controls.OfType(Of Button)().First().PerformClick()
            ' Mag N's March sale has no seller, so the seller button refuses with a message.
            C(Of ucDateRange)(f, "ucDateVSel").InitValues(#3/1/2024#, #3/31/2024#)
            C(Of Button)(f, "btVendeur").PerformClick()
            ' Single holds because Ecran cleared messages when the screen opened.
            Assert.Equal("Aucun vendeur disponible pour ce filtre", messages.Single())
            C(Of Control)(f, "UcProdFilter1").Controls.OfType(Of TextBox)().Single().Text = "999999999999999"
            Cherche(f)
            ' An unknown article code in the product filter's text box gives a second message when
            ' the search runs.
            Assert.Equal("Article inexistant", messages(1))
        End Sub)
    End Sub
End Class
