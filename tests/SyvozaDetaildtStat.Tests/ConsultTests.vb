Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports Syvoza.Detail.dtStat
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Xunit

''' <summary>
''' The consultations of one model or article, on stores Mag N and Mag S, models Botte (Rouge and Noir, 38 and 40) and
''' Pull of one supplier; purchases in January 2024, sales in February, one of each outside. By article and store:
''' R38 Mag N stock 6 (bought 10 at 40, P.V. 100; sold 3 at 90 by Jean Dupont; 3 on order), Mag S 1 (P.V. 95);
''' R40 Mag N 2 (bought 4), Mag S 0; N38 Mag S 3 at 42 (bought 6 at 42, sold 2 at 100 to a client); N40 Mag S 0 at 42;
''' Pull R40 Mag N 4 at 20 (P.V. 50, bought 5); Pull R40 length L bought 2 in Mag S.
''' </summary>
Public Class ConsultTests
    ''' <summary>
    ''' These are the cells before the model name in each fgResult row when rows are per model: a
    ''' False flag, the supplier, the category, an empty cell and the sub-category. They are
    ''' compared after Net has cut the supplier name's suffix.
    ''' </summary>
    Private Const B = "False|Fourn C|Chaussures||Bottes|"
    ''' <summary>Botte bought, by size and store.</summary>
    Private Shared ReadOnly Achats As String() = {"Taille/Couleur|Total|Noir|Rouge", "Total|20|6|14", "38|16|6|10", "Mag N|10||10", "Mag S|6|6|", "40|4||4", "Mag N|4||4", "Mag S|||"}

    ''' <summary>
    ''' Ids of one test's data set. r38 is the article Rouge 38 and n38 is Noir 38.
    ''' </summary>
    Private Class Jeu
        Public m1, m2, fourn, botte, pull, vendeur As Integer
        Public r38, n38 As Long
    End Class

    ''' <summary>
    ''' Appends SCOPE_IDENTITY to the batch so it returns the identity of its insert, cast to bigint
    ''' so CLng works for every table. sql must insert into a table with an identity column.
    ''' </summary>
    Private Shared Function Id(sql As String, ParamArray v() As Object) As Long
        Return CLng(Exec(sql & "; SELECT CAST(SCOPE_IDENTITY() AS bigint)", v))
    End Function

    Private Shared Function NewJeu() As Jeu
        Dim j As New Jeu With {.m1 = NewFournMag(2, "Mag N"), .m2 = NewFournMag(2, "Mag S"), .fourn = NewFournMag(1, "Fourn C")}
        ' Both stores are made visible to workstation 1. The current user's saved options for
        ' frmStockStatV and frmPrintStatDetOpt are deleted so choices from an earlier test don't
        ' carry over.
        Exec("INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1), (@p1, 1); DELETE FROM dbo.dialogOpt WHERE uid = dbo.current_uid() AND form IN ('frmStockStatV', 'frmPrintStatDetOpt')", j.m1, j.m2)
        j.vendeur = CInt(Id("INSERT INTO dbo.Vendeur (nom, prenom) VALUES ('Dupont', 'Jean')"))
        ' The inner insert runs first, and its Categorie id becomes the sub-category's idCat.
        Dim sc = Id("INSERT INTO dbo.SousCategorie (nom, idCat) VALUES ('Bottes', @p0)", Id("INSERT INTO dbo.Categorie (nom, idTVA) VALUES ('Chaussures', 1)"))
        ' The reference is "REF-" plus the name's first letter, giving REF-B for Botte and REF-P
        ' for Pull.
        Dim m = Function(n As String, o As String) CInt(Id("INSERT INTO dbo.Model (nom, idFourn, idSCat, reference, observations) VALUES (@p0, @p1, @p2, @p3, @p4)", n, j.fourn, sc, "REF-" & n(0), o))
        j.botte = m("Botte", "cuir") : j.pull = m("Pull", "laine")
        Exec("INSERT INTO dbo.Mod_Crit (idMod, idCrit) VALUES (@p0, @p1)", j.botte, Id("INSERT INTO dbo.Critere (nom) VALUES ('Hiver')"))
        ' c(0) is Rouge and c(1) is Noir. t(0) is 38 and t(1) is 40. The tuples below index these
        ' arrays.
        Dim c = {"Rouge", "Noir"}.Select(Function(n) Id("INSERT INTO dbo.couleur (nom) VALUES (@p0)", n)).ToArray()
        Dim t = {"38", "40"}.Select(Function(n) Id("INSERT INTO dbo.Taille (nom) VALUES (@p0)", n)).ToArray()
        Dim lg = Id("INSERT INTO dbo.Longueur (nom) VALUES ('L')")
        ' Each tuple is (model, colour index, size index, length). a(0) is Rouge 38, a(1) Rouge
        ' 40, a(2) Noir 38, a(3) Noir 40, a(4) Pull Rouge 40, and a(5) Pull Rouge 40 length L. The
        ' designation joins the two indexes, so a(0) is "Art 00". Every article has a last P.A. of
        ' 45.
        Dim a = {(j.botte, 0, 0, 0L), (j.botte, 0, 1, 0L), (j.botte, 1, 0, 0L), (j.botte, 1, 1, 0L), (j.pull, 0, 1, 0L), (j.pull, 0, 1, lg)}.Select(Function(x) Id("INSERT INTO dbo.Article (idMod, idCoul, idTail, idLong, dernierPA, designation) VALUES (@p0, @p1, @p2, @p3, 45, @p4)",
            x.Item1, c(x.Item2), t(x.Item3), x.Item4, "Art " & x.Item2 & x.Item3)).ToArray()
        j.r38 = a(0) : j.n38 = a(2)
        ' Positions give the @pN names: @p2 to @p5 are the Botte articles, @p6 and @p11 the Pull
        ' ones, @p9 the seller and @p10 the client.
        Dim p As Object() = {j.m1, j.m2, a(0), a(1), a(2), a(3), a(4), j.botte, j.pull, j.vendeur, NewFournMag(3, "Client K"), a(5)}
        Exec("INSERT INTO dbo.StockMag (idMag, idArt, quantite, prixAchatMoy, prixVente) VALUES (@p0, @p2, 6, 40, 100), (@p1, @p2, 1, 40, 95), (@p0, @p3, 2, 40, 100), (@p1, @p3, 0, 40, 100), " &
             "(@p1, @p4, 3, 42, 100), (@p1, @p5, 0, 42, 100), (@p0, @p6, 4, 20, 50)", p)
        ' The December 2023 purchase of 7 Rouge 38 falls outside the January range the screens
        ' use.
        Exec("INSERT INTO dbo.StatAchat (idMag, idArt, idMod, date, quantite, prixAchat, prixVente) VALUES (@p0, @p2, @p7, '2024-01-05', 10, 40, 100), (@p0, @p3, @p7, '2024-01-05', 4, 40, 100), " &
             "(@p1, @p4, @p7, '2024-01-12', 6, 42, 100), (@p0, @p2, @p7, '2023-12-20', 7, 40, 100), (@p0, @p6, @p8, '2024-01-08', 5, 20, 50), (@p1, @p11, @p8, '2024-01-09', 2, 22, 55)", p)
        ' The March sale of 9 falls outside February. Of the two February sales, one has a seller
        ' and no client, and the other a client and no seller.
        Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente, idVendeur, idClient) VALUES (@p0, @p2, @p7, '2024-02-03', '1000', 3, 40, 90, @p9, NULL), " &
             "(@p1, @p4, @p7, '2024-02-10', '1500', 2, 42, 100, NULL, @p10), (@p0, @p2, @p7, '2024-03-15', '1000', 9, 40, 100, NULL, NULL)", p)
        ' An order for 5 Rouge 38 in Mag N with 3 still to receive; this is the "on order 3" of
        ' the article screen.
        Exec("INSERT INTO dbo.LigneCom (idCom, idArt, quantiteCom, quantiteRest, prixAchat, prixVente) VALUES (@p0, @p1, 5, 3, 40, 100)",
             Id("INSERT INTO dbo.Commande (idFourn, idMag, dateCom) VALUES (@p0, @p1, '2024-01-20')", j.fourn, j.m1), j.r38)
        ' The selector is refreshed so it knows the new stores, then limited to the two of this
        ' data set.
        gMagSelector.Refresh()
        gMagSelector.SetSelection({j.m1, j.m2})
        Return j
    End Function

#Region "Driving the screens"
    ''' <summary>
    ''' reponses holds one-shot dialog handlers that Ecran's timer offers each new dialog. messages
    ''' collects the text of the message boxes it closed, and any exception a handler raised.
    ''' </summary>
    Private Shared ReadOnly reponses As New List(Of Func(Of Form, Boolean)), messages As New List(Of String)

    ''' <summary>Opens frm by show; act runs once it is shown (and has searched), then it closes.</summary>
    Private Shared Function Ecran(Of F As Form)(frm As F, show As Func(Of F, DialogResult), act As Action(Of F)) As DialogResult
        ' An exception from act is kept here and rethrown after the form is closed, with its
        ' original stack trace.
        Dim err As ExceptionDispatchInfo = Nothing
        messages.Clear()
        ' The timer polls every 100 ms. Its ticks also run inside the modal loops of dialogs that
        ' act opens, so those dialogs get answered while act is blocked.
        Using t As New Timer With {.Interval = 100}, d0 As IDisposable = frm
            AddHandler t.Tick, Sub()
                ' A Tag marks a dialog already handled, so later ticks skip it. A preview still
                ' open after being handled is closed again.
                For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x IsNot frm).ToList()
                    ' Under Mono a preview may ignore a close while it loads: it is closed again.
                    If d.Tag IsNot Nothing Then
                        If TypeOf d Is PrintPreviewDialog Then d.Close()
                        Continue For
                    End If
                    ' The mark is set before handling so a dialog reached again by a nested tick
                    ' is not handled twice.
                    d.Tag = "vu"
                    If TypeOf d Is frmMessageBox OrElse d.GetType().Name = "MessageBoxForm" Then
                        messages.Add(String.Join(" ", d.Controls.OfType(Of Label).Select(Function(l) l.Text))) : d.Close()
                    Else
                        ' The first handler that accepts the dialog is removed, so it serves once.
                        ' If none accepts, the mark is cleared so a handler queued later can still
                        ' take the dialog on a following tick.
                        Dim r = reponses.FirstOrDefault(Function(x) x(d))
                        If r IsNot Nothing Then reponses.Remove(r) Else d.Tag = Nothing
                    End If
                Next
            End Sub
            ' BeginInvoke queues act until the Shown handlers have returned, so the form has done
            ' its own work on showing before act runs.
            AddHandler frm.Shown, Sub() frm.BeginInvoke(Sub()
                t.Start()
                Try
                    act(frm)
                Catch ex As Exception
                    err = ExceptionDispatchInfo.Capture(ex)
                End Try
                ' The form is closed even when act threw, so show always returns.
                frm.Close()
            End Sub)
            Ecran = show(frm)
        End Using
        ' Handlers left unused are dropped so they can't answer a dialog of the next screen. The
        ' captured exception surfaces only after frm is disposed.
        reponses.Clear()
        err?.Throw()
    End Function

    ''' <summary>The next dialog T goes to act.</summary>
    Private Shared Sub Quand(Of T As Form)(act As Action(Of T))
        ' Returning False leaves a dialog of another type to other handlers. If act throws, the
        ' error goes to messages and the dialog is closed, so the screen does not wait on it.
        reponses.Add(Function(f)
            If TypeOf f IsNot T Then Return False
            Try
                act(DirectCast(f, T))
            Catch ex As Exception
                messages.Add(ex.ToString()) : f.Close()
            End Try
            Return True
        End Function)
    End Sub

    ''' <summary>The next store list keeps these stores.</summary>
    Private Shared Sub Magasins(ParamArray ids() As Integer)
        ' Typed on Form, so this handler takes the next unanswered dialog. Single throws if that
        ' dialog lacks exactly one CheckedListBox, and Quand then records the error. Items are
        ' ListItem, matched on ID.
        Quand(Of Form)(Sub(f)
            Dim l = f.Controls.OfType(Of CheckedListBox)().Single()
            For i = 0 To l.Items.Count - 1
                l.SetItemChecked(i, ids.Contains(DirectCast(l.Items(i), ListItem).ID))
            Next
            f.AcceptButton.PerformClick()
        End Sub)
    End Sub

    Private Shared Function C(Of T As Control)(f As Control, nom As String) As T
        ' Find searches nested controls. Index 0 throws when no control has that name.
        Return DirectCast(f.Controls.Find(nom, True)(0), T)
    End Function

    ''' <summary>Less the names' unique ends.</summary>
    Private Shared Function Net(s As String) As String
        ' A store or supplier name followed by a space and a word, such as "Mag N x7", becomes
        ' "Mag N". No-break and narrow no-break spaces, which number formatting can use as group
        ' separators, become plain spaces, so "1 195,00" compares equal.
        Return Text.RegularExpressions.Regex.Replace(s, "(Mag [NS]|Fourn C) \w+", "$1").Replace(ChrW(160), " ").Replace(ChrW(&H202F), " ")
    End Function

    Private Shared Function Grille(f As Control, Optional nom As String = "fgDetail") As String()
        ' The control itself is used if it is a grid; otherwise the grid named nom is searched
        ' for.
        Dim g = If(TryCast(f, C1FlexGrid), C(Of C1FlexGrid)(f, nom))
        ' Only visible rows and columns are kept. Each row becomes its displayed cell texts joined
        ' by "|", so hidden columns never shift the expected strings.
        Return Enumerable.Range(0, g.Rows.Count).Where(Function(r) g.Rows(r).IsVisible).Select(
            Function(r) Net(String.Join("|", Enumerable.Range(0, g.Cols.Count).Where(Function(x) g.Cols(x).Visible).Select(Function(x) g.GetDataDisplay(r, x))))).ToArray()
    End Function

    Private Shared Sub Evt(c As Control, nom As String, e As EventArgs)
        ' Calls a protected Control.OnXxx method by reflection, raising the event as user input
        ' would without sending a window message. nom must name a non-public instance method
        ' taking one argument.
        GetType(Control).GetMethod(nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Shared Sub Touche(f As Form, k As Keys)
        Evt(f, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    Private Shared Sub Clic(f As Control, r As Integer, col As Integer, Optional double_ As Boolean = False)
        Dim g = C(Of C1FlexGrid)(f, "fgDetail")
        ' Selecting first places the cursor on the cell that the mouse-up or double-click handler
        ' then reads.
        g.Select(r, col)
        Evt(g, If(double_, "OnDoubleClick", "OnMouseUp"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>Side panel: P.A., P.V., quantities, markup.</summary>
    Private Shared Function Panneau(f As Control) As String
        ' For example, "40,00 100,00 Qte. Stock: 6 Qte. Vente: 3 2,50", where the markup 2,50 is
        ' 100 / 40.
        Return String.Join(" ", {"lblPA", "lblPV", "lblQte1T", "lblQte1", "lblQte2T", "lblQte2", "lblTxMarque"}.Select(Function(n) C(Of Label)(f, n).Text))
    End Function

    ''' <summary>Side panel's article labels.</summary>
    Private Shared Function Info(f As Control, ParamArray noms() As String) As String()
        ' The labels are private fields of the ucDetArt control named ucDetStatArt1, read by
        ' reflection.
        Return noms.Select(Function(n) DirectCast(GetType(ucDetArt).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(C(Of Control)(f, "ucDetStatArt1")), Label).Text).ToArray()
    End Function

    ''' <summary>The next preview's document.</summary>
    Private Shared Function Apercu() As List(Of String)
        ' The list stays empty until a preview opens, so this must be called before the action
        ' that prints. It is then filled with one line per RenderText and one line per row of each
        ' RenderTable.
        Dim lignes As New List(Of String)
        Quand(Of PrintPreviewDialog)(Sub(p)
            For Each o In DirectCast(p.Document, C1PrintDocument).Body.Children
                If TypeOf o Is RenderText Then lignes.Add(Net(DirectCast(o, RenderText).Text))
                Dim tb = TryCast(o, RenderTable)
                ' For a non-table the upper bound is -1, so the loop does not run.
                For r = 0 To If(tb Is Nothing, -1, tb.Rows.Count - 1)
                    lignes.Add(Net(String.Join("|", Enumerable.Range(0, tb.Cols.Count).Select(Function(x) tb.Cells(r, x).Text))))
                Next
            Next
            p.Close()
        End Sub)
        Return lignes
    End Function

    Private Shared Sub Options(compare As Boolean)
        Quand(Of frmPrintStatDetOpt)(Sub(o)
            ' Both boxes follow compare: a comparison store by store, or the detail with the
            ' stores folded under the sizes, as the print tests assert.
            C(Of RadioButton)(o, "rbCompare").Checked = compare
            C(Of CheckBox)(o, "chkDetailMag").Checked = compare
            C(Of Button)(o, "btOK").PerformClick()
        End Sub)
    End Sub
#End Region

#Region "frmStatConsult"
    ''' <summary>As frmStatRecherche's zoom opens it: purchases in January, sales in February.</summary>
    Private Shared Function Consult(j As Jeu, type As TypeStatEnum, act As Action(Of frmStatConsult), Optional prep As Action(Of frmStatConsult) = Nothing) As DialogResult
        Dim a As New ucDateRange, v As New ucDateRange
        ' 2024 is a leap year, so February ends on the 29th.
        a.InitValues(#1/1/2024#, #1/31/2024#) : v.InitValues(#2/1/2024#, #2/29/2024#)
        Dim f As New frmStatConsult
        ' prep runs before the model and dates are set and before showing, so properties such as
        ' the seller apply to the first search.
        prep?.Invoke(f)
        f.SetModelData(j.botte, -1, 0, 0, 0)
        f.SetDateInfo(a, v)
        Return Ecran(f, Function(x) x.ShowDialog(type, gMagSelector.AllElemSelected), act)
    End Function

    <Fact>
    Public Sub StatConsult_TaillesMagasinsCouleurs_F4EtPanneau()
        Dim j = NewJeu()
        Consult(j, TypeStatEnum.AchatVente, Sub(f)
            Assert.Equal("Statistiques Achat/Vente - Détail modèle - Quantités achetées", f.Text)
            ' Purchases in January only: Rouge 38 has 10 in Mag N, and the December purchase of 7
            ' is excluded.
            Assert.Equal(Achats, Grille(f))
            ' The first cell, Rouge 38 in Mag N: bought at 40 for 100, stock 6, sold 3.
            Assert.Equal("40,00 100,00 Qte. Stock: 6 Qte. Vente: 3 2,50", Panneau(f))
            ' Each F4 moves from bought to sold, then to stock, then back to bought.
            Touche(f, Keys.F4)
            Assert.Equal({"Statistiques Achat/Vente - Détail modèle - Quantités vendues", "Affichage des stocks (F4)"}, {f.Text, C(Of Button)(f, "btChangeDisplayMode").Text})
            ' February sales only: 3 Rouge 38 in Mag N and 2 Noir 38 in Mag S. The March sale of 9
            ' is left out.
            Assert.Equal({"Total|5|2|3", "38|5|2|3", "Mag N|3||3", "Mag S|2|2|", "40|||"}, Grille(f).Skip(1).Take(5))
            ' In sales mode the panel shows the sale price 90, and the markup becomes 90 / 40 =
            ' 2,25.
            Assert.Equal("40,00 90,00 Qte. Achat: 10 Qte. Stock: 6 2,25", Panneau(f))
            Touche(f, Keys.F4)
            Assert.EndsWith("Quantités en stock", f.Text)
            ' Stock: Rouge 38 is 6 + 1 = 7 and Noir 38 is 3, so the total is 6 + 1 + 2 + 0 + 3 + 0
            ' = 12. Stored zero stocks show 0, while the missing Noir 40 row in Mag N stays blank.
            Assert.Equal({"Total|12|3|9", "38|10|3|7", "Mag N|6||6", "Mag S|4|3|1", "40|2|0|2", "Mag N|2||2", "Mag S|0|0|0"}, Grille(f).Skip(1))
            Assert.Equal("40,00 100,00 Qte. Achat: 10 Qte. Vente: 3 2,50", Panneau(f))
            ' Back to purchases; Noir 38 in Mag S, chosen with the mouse, and its article.
            Touche(f, Keys.F4)
            ' Row 4 is Mag S under size 38, after the header, Total, 38 and Mag N rows. Column 2
            ' is Noir.
            Clic(f, 4, 2)
            ' The markup 2,38 is 100 / 42, rounded.
            Assert.Equal("42,00 100,00 Qte. Stock: 3 Qte. Vente: 2 2,38", Panneau(f))
            Assert.Equal({"Noir", "38", CStr(j.n38)}, Info(f, "lblCoul", "lblTaille", "lblCodeB"))
        End Sub)
    End Sub

    <Fact>
    Public Sub StatConsult_GroupementParMagasinOuParTaille()
        Dim j = NewJeu()
        Consult(j, TypeStatEnum.Achat, Sub(f)
            Dim b = C(Of Button)(f, "btChangeGrouping")
            b.PerformClick()
            ' Mag N's 14 is 10 Rouge 38 plus 4 Rouge 40.
            Assert.Equal({"Magasin/Couleur|Total|Noir|Rouge", "Total|20|6|14", "Mag N|14||14", "38|10||10", "40|4||4", "Mag S|6|6|", "38|6|6|", "40|||"}, Grille(f))
            Assert.Equal("Grouper par couleur", b.Text)
            b.PerformClick()
            ' A second click goes back to grouping by size.
            Assert.Equal("38|16|6|10", Grille(f)(2))
        End Sub)
        ' One store: no grouping, one row per size.
        gMagSelector.SetSelection({j.m1})
        Consult(j, TypeStatEnum.Vente, Sub(f)
            Assert.False(C(Of Button)(f, "btChangeGrouping").Visible)
            ' Mag N sold only Rouge, so the Noir column is gone.
            Assert.Equal({"Taille/Couleur|Total|Rouge", "Total|3|3", "38|3|3", "40||"}, Grille(f))
        End Sub)
    End Sub

    <Fact>
    Public Sub StatConsult_ImpressionDetailOuComparatif()
        Dim j = NewJeu()
        ' The preview and options handlers are queued before printing. Each answers only a dialog
        ' of its own type.
        Dim doc = Apercu()
        Options(False)
        Consult(j, TypeStatEnum.Achat, Sub(f) C(Of Button)(f, "btPrint").PerformClick())
        ' The stores folded under the sizes.
        Assert.Equal({"Statistiques Achat - Détail modèle - Quantités achetées", "Mag N, Mag S", "Plage de date: 01/01/2024 au 31/01/2024", " ", "Modèle : Botte (REF-B)",
                      "Fournisseur : Fourn C    Catégorie : Chaussures / Bottes", "Taille/Couleur|Total|Noir|Rouge", "Total|20|6|14", "38|16|6|10", "40|4||4", " "}, doc)
        doc = Apercu()
        Options(True)
        Consult(j, TypeStatEnum.AchatVente, Sub(f) C(Of Button)(f, "btPrint").PerformClick())
        ' Purchases, sales and stock of each size, store by store.
        Assert.Equal("Statistiques Achat/Vente - Détail modèle - Comparaisons achats / ventes / stocks", doc(0))
        ' Skip(7) passes the title, the stores, the dates, the blank line, the model, the supplier
        ' and the header. The stock of 38 is Mag N's 6 plus Mag S's 1 + 3.
        Assert.Equal({"38|||", "Achat|16|6|10", "Mag N|10||10", "Mag S|6|6|", "Vente|5|2|3", "Mag N|3||3", "Mag S|2|2|", "Stock|10|3|7", "Mag N|6||6", "Mag S|4|3|1",
                      "40|||", "Achat|4||4"}, doc.Skip(7).Take(12))
    End Sub

    <Fact>
    Public Sub StatConsult_DoubleClicSurUnArticle_SaConsultation()
        Dim j = NewJeu()
        Dim titre As String = Nothing, g As String() = Nothing
        ' Queued before the screen opens so it catches the article consultation that the
        ' double-click opens. Closing it ends that nested dialog.
        Quand(Of frmStatConsult)(Sub(a)
            titre = a.Text : g = Grille(a)
            a.Close()
        End Sub)
        ' Row 3, column 3 is Mag N under size 38, in the Rouge column.
        Consult(j, TypeStatEnum.Achat, Sub(f) Clic(f, 3, 3, True))
        Assert.Equal("Statistiques Achat - Détail article - Quantités achetées", titre)
        ' Rouge in every store of the workstation, one column per size: the rows with figures.
        Assert.Equal({"Magasin/Article|Total|38|40", "Total|14|10|4", "Mag N|14|10|4"}, g.Where(Function(l) Not l.EndsWith("|||")))
    End Sub

    <Fact>
    Public Sub StatConsult_VendeurTypeDeVenteEtModeSansVue()
        Dim j = NewJeu()
        Consult(j, TypeStatEnum.Vente, Sub(f)
            Assert.Equal("Statistiques Vente - Jean Dupont - Détail modèle - Quantités vendues", f.Text)
            ' Only Jean Dupont's sale is counted, 3 Rouge 38 in Mag N. The client's Noir sale is
            ' left out.
            Assert.Equal({"Total|3||3", "38|3||3"}, Grille(f).Skip(1).Take(2))
        End Sub, Sub(f)
            f.IdVendeur = j.vendeur
            f.NomVendeur = "Jean Dupont"
        End Sub)
        ' onlyGC keeps only the sale made to the client, 2 Noir, while excludeGC keeps the other
        ' one, 3 Rouge.
        Consult(j, TypeStatEnum.Vente, Sub(f) Assert.Equal("Total|2|2|", Grille(f)(1)), Sub(f) f.GCStatMode = GCFilterMode.onlyGC)
        Consult(j, TypeStatEnum.Vente, Sub(f) Assert.Equal("Total|3||3", Grille(f)(1)), Sub(f) f.GCStatMode = GCFilterMode.excludeGC)
        ' With onlyPVC the screen returns Abort without being shown, so act, which would fail,
        ' never runs.
        Assert.Equal(DialogResult.Abort, Consult(j, TypeStatEnum.Vente, Sub(f) Assert.True(False), Sub(f) f.GCStatMode = GCFilterMode.onlyPVC))
    End Sub
#End Region

    ''' <summary>As frmStatRechercheCopyToto's zoom opens it.</summary>
    Private Shared Sub Article(j As Jeu, type As TypeStatEnum, achatsEtCommandes As Boolean, act As Action(Of frmStartArticleConsult))
        Dim f As New frmStartArticleConsult, a As New ucDateRange, v As New ucDateRange
        a.InitValues(#1/1/2024#, #1/31/2024#) : v.InitValues(#2/1/2024#, #2/29/2024#)
        ' CObj gives the first tuple an Object value, so all the mixed values share one tuple
        ' type. Each name must be a non-public instance property of the form. Without
        ' achatsEtCommandes, the purchase and order ranges are Nothing.
        For Each x In {("typeStat", CObj(type)), ("idArt", j.r38), ("idMod", j.botte), ("ean", "EAN38"), ("coul", "Rouge"), ("tail", "38"), ("longueur", ""), ("ucDateVSel", v),
                       ("ucDateASel", If(achatsEtCommandes, a, Nothing)), ("ucDateCom", If(achatsEtCommandes, a, Nothing))}
            GetType(frmStartArticleConsult).GetProperty(x.Item1, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, x.Item2)
        Next
        Ecran(f, Function(x) x.ShowDialog(), act)
    End Sub

    <Fact>
    Public Sub ArticleConsult_UneLigneParMagasinDuStock()
        Dim j = NewJeu()
        Article(j, TypeStatEnum.statForAll, True, Sub(f)
            ' Stock 7 is 6 + 1. The 3 on order are the order line still to receive. The
            ' coefficient 2,50 is 100 / 40.
            Assert.Equal({"Magasin|Q. Vente|Q. Stock|Q. Cmd.|Q. Achat|P. Vendu|P. Vente|P. Achat|Coef", "Total|3|7|3|10|100,00||40,00|2,50",
                          "Mag N|3|6|3|10|100,00|100,00|40,00|2,50", "Mag S||1||||||"}, Grille(f, "fgResult"))
            ' lblPA shows the article's last P.A., 45.
            Assert.Equal({"Botte (REF-B)", "Rouge", "38", CStr(j.r38), "EAN38", "45,00"}, Info(f, "lblMod", "lblCoul", "lblTaille", "lblCodeB", "lblEAN").Append(C(Of Label)(f, "lblPA").Text))
        End Sub)
        ' For sales only, the sales give the averages (sold 3 at 90); no purchase, order nor markup column.
        Article(j, TypeStatEnum.statForAchats, False, Sub(f) Assert.Equal({"Magasin|Q. Vente|Q. Stock|P. Vendu|P. Vente", "Total|3|7|90,00|",
            "Mag N|3|6|90,00|100,00", "Mag S||1||"}, Grille(f, "fgResult")))
    End Sub

#Region "frmRepartCTL"
    ''' <summary>As the main menu opens it.</summary>
    Private Shared Sub Repart(act As Action(Of frmRepartCTL))
        ' The dates are set inside act, after the screen is shown, and before any search.
        Ecran(New frmRepartCTL, Function(x) x.ShowDialog(TypeBon.Inventaire), Sub(f)
            C(Of ucDateRange)(f, "ucDateASel").InitValues(#1/1/2024#, #1/31/2024#)
            C(Of ucDateRange)(f, "ucDateVSel").InitValues(#2/1/2024#, #2/29/2024#)
            act(f)
        End Sub)
    End Sub

    Private Shared Sub Repartir(f As Form, idMod As Integer)
        ' An idMod of -1 selects no model, and the search is refused.
        C(Of ucBaseProdFilter)(f, "UcProdFilter1").idMod = idMod
        C(Of Button)(f, "btSearch").PerformClick()
    End Sub

    <Fact>
    Public Sub Repartition_CouleursTaillesLongueursDuModeleDuFiltre()
        Dim j = NewJeu()
        Dim doc = Apercu()
        Options(False)
        Repart(Sub(f)
            Repartir(f, j.botte)
            Assert.Equal("Répartition Botte - Quantités achetées", f.Text)
            Assert.Equal(Achats, Grille(f))
            Assert.Equal("40,00 100,00 Qte. Stock: 6 Qte. Vente: 3 2,50", Panneau(f))
            Dim t As New List(Of String)
            For i = 1 To 3
                Touche(f, Keys.F4)
                ' Substring(20) cuts "Répartition Botte - ", leaving the quantity kind, followed
                ' by the grid's Total row.
                t.Add(f.Text.Substring(20) & " " & Grille(f)(1))
            Next
            Assert.Equal({"Quantités vendues Total|5|2|3", "Quantités en stock Total|12|3|9", "Quantités achetées Total|20|6|14"}, t)
            ' Printing uses the preview and options handlers queued before Repart.
            C(Of Button)(f, "btPrint").PerformClick()
            Assert.Equal({"Répartition Botte - Quantités achetées", "Mag N, Mag S", "Plage de date: 01/01/2024 au 31/01/2024", " ", "Modèle : Botte (REF-B)"}, doc.Take(5))
            ' One size: a column per article, a block per length.
            Repartir(f, j.pull)
            ' Pull has the single size 40, so the columns are articles. The first block counts the
            ' 5 without a length, all in Mag N.
            Assert.Equal({"Couleur/Article|Total|40", "Total|5|5", "Rouge|5|5", "Mag N|5|5", "Mag S||"}, Grille(f))
            ' Index 1 picks the second length block, L, whose 2 were bought in Mag S.
            C(Of Control)(f, "pbLigneType").Controls.OfType(Of ComboBox)().Single().SelectedIndex = 1
            Assert.Equal({"Total|2|2", "Rouge|2|2", "Mag N||", "Mag S|2|2"}, Grille(f).Skip(1))
        End Sub)
    End Sub

    ''' <summary>Double-click on an article cell: its statistics over the screen's periods.</summary>
    <Fact>
    Public Sub Repartition_DoubleClicSurUnArticle_SaConsultation()
        Dim j = NewJeu()
        Dim titre As String = Nothing, g As String() = Nothing
        Quand(Of frmStatConsult)(Sub(a)
            titre = a.Text : g = Grille(a)
            a.Close()
        End Sub)
        Repart(Sub(f)
            Repartir(f, j.botte)
            ' Row 3, column 3 is the Mag N row in the Rouge column.
            Clic(f, 3, 3, True)
        End Sub)
        ' The article screen takes the type Achat/Vente from the distribution screen.
        Assert.Equal("Statistiques Achat/Vente - Détail article - Quantités achetées", titre)
        ' Rouge bought in January, one column per size.
        Assert.Equal({"Magasin/Article|Total|38|40", "Total|14|10|4", "Mag N|14|10|4"}, g.Where(Function(l) Not l.EndsWith("|||")))
    End Sub

    <Fact>
    Public Sub Repartition_SansModeleRefuseeEtMagasinsChoisis()
        Dim j = NewJeu()
        Repart(Sub(f)
            Repartir(f, -1)
            ' The refusal reaches messages through Ecran's timer, which closed the message box.
            Assert.Equal("Choisissez un modèle", messages.Single())
            Assert.DoesNotContain("Quantités", f.Text)
            ' Mag S alone, through the form's store selector: its purchases Noir 38, Rouge in its stock only.
            Magasins(j.m2)
            C(Of Control)(f, "ucElemSel").Controls.OfType(Of Button)().First().PerformClick()
            Repartir(f, j.botte)
            Assert.Equal({"Taille/Couleur|Total|Noir|Rouge", "Total|6|6|", "38|6|6|", "40|||"}, Grille(f))
        End Sub)
    End Sub
#End Region

#Region "frmStockStatV"
    ''' <summary>As the main menu opens it; the test's supplier, sales in February.</summary>
    Private Shared Sub Stock(j As Jeu, act As Action(Of frmStockStatV))
        Ecran(New frmStockStatV, Function(x) x.ShowDialog(), Sub(f)
            C(Of ucBaseProdFilter)(f, "UcProdFilter1").idFourn = j.fourn
            C(Of ucDateRange)(f, "ucDateVSel").InitValues(#2/1/2024#, #2/29/2024#)
            act(f)
        End Sub)
    End Sub

    ''' <summary>
    ''' Skip(2) drops the two header rows of fgResult.
    ''' </summary>
    Private Shared Function Cherche(f As Form) As String()
        C(Of Button)(f, "btSearch").PerformClick()
        Return Grille(f, "fgResult").Skip(2).ToArray()
    End Function

    <Fact>
    Public Sub StockStatV_ValeurDuStockEtVentesParModeleOuArticle()
        Dim j = NewJeu()
        Stock(j, Sub(f)
            ' Botte: 12 in stock worth 486 at cost (P.A.M. 40.50) and 1195 at sale price; 5 sold for 470 in February.
            Dim g = Cherche(f)
            ' Botte at cost is 6x40 + 1x40 + 2x40 + 3x42 = 486, so the average is 486 / 12 =
            ' 40,50. At sale price it is 6x100 + 95 + 2x100 + 3x100 = 1195. February sales are
            ' 3x90 + 2x100 = 470.
            Assert.Equal({B & "Botte|12|40,50|45,00|486,00|99,58|1 195,00||5|470,00", B & "Pull|4|20,00|45,00|80,00|50,00|200,00|||"}, g.Skip(1))
            ' Totals: the last P.A. over the whole quantities (16 x 45), the ratio of the totals (1395 / 566).
            Assert.Matches("^\|Total\|{5}16\|35,38\|720,00\|566,00\|87,19\|1 395,00\|246,5 .\|5\|470,00$", g(0))
            C(Of CheckBox)(f, "chkNoCumul").Checked = True
            ' Each article row is cut after "|Bottes|", leaving the model, colour, size and
            ' figures.
            Dim art = Function() Cherche(f).Skip(1).Select(Function(l) l.Substring(l.IndexOf("|Bottes|") + 8)).ToArray()
            ' Rouge 38 has 7 in stock: 7x40 = 280 at cost, and 600 + 95 = 695 at sale price, which
            ' is 99,29 on average.
            Assert.Equal({"Botte|Rouge|38|7|40,00|45,00|280,00|99,29|695,00||3|270,00", "Botte|Rouge|40|2|40,00|45,00|80,00|100,00|200,00|||",
                          "Botte|Noir|38|3|42,00|45,00|126,00|100,00|300,00||2|200,00", "Pull|Rouge|40|4|20,00|45,00|80,00|50,00|200,00|||"}, art())
            ' Per article, the cell after the flag holds the article id.
            Assert.StartsWith("False|" & j.r38 & "|", Grille(f, "fgResult")(3))
            ' With the zero stocks: Noir 40 at its stored prices.
            C(Of CheckBox)(f, "chkDisplayStockZero").Checked = True
            Assert.Equal("Botte|Noir|40|0|42,00|45,00|0,00|100,00|0,00|||", art()(3))
            ' Mag S alone.
            Magasins(j.m2)
            C(Of Control)(f, "elemSel").Controls.OfType(Of Button)().First().PerformClick()
            C(Of CheckBox)(f, "chkNoCumul").Checked = False
            ' Mag S: Botte 1 + 0 + 3 + 0 = 4 in stock, 40 + 126 = 166 at cost (41,50 average) and
            ' 95 + 300 = 395 at sale price. It sold 2 Noir for 200.
            Assert.Equal({B & "Botte|4|41,50|45,00|166,00|98,75|395,00||2|200,00"}, Cherche(f).Skip(1))
        End Sub)
    End Sub

    <Fact>
    Public Sub StockStatV_ColonnesCriteresObservationReferenceDesignation()
        Dim j = NewJeu()
        Stock(j, Sub(f)
            ' The menu items are those of the dropdowns in the status strip.
            Dim m = C(Of StatusStrip)(f, "C1StatusBar1").Items.OfType(Of ToolStripDropDownItem)().SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripItem)()).ToList()
            For Each t In {"Afficher les critères", "Afficher les observations", "Afficher la référence modèle", "Afficher la désignation article"}
                m.First(Function(i) i.Text = t).PerformClick()
            Next
            Cherche(f)
            Dim g = C(Of C1FlexGrid)(f, "fgResult")
            ' Row 1 holds the headers of the optional columns 11, 12 and 14.
            Assert.Equal({"Observation", "Référence", "Critères"}, {11, 12, 14}.Where(Function(x) g.Cols(x).Visible).Select(Function(x) CStr(g(1, x))))
            Assert.Equal({"cuir", "REF-B", "Hiver"}, {11, 12, 14}.Select(Function(x) CStr(g(3, x))))
            ' The designation, per article only.
            Assert.False(g.Cols(13).Visible)
            C(Of CheckBox)(f, "chkNoCumul").Checked = True
            Cherche(f)
            ' Row 3 is Rouge 38, the article a(0), so its designation is "Art 00".
            Assert.Equal({True, "Art 00"}, {g.Cols(13).Visible, g(3, 13)})
        End Sub)
    End Sub

    <Fact>
    Public Sub StockStatV_ZoomStockParMagasin_NouvelleRechercheSurOK()
        Dim j = NewJeu()
        Dim z As String() = Nothing
        ' Queues a handler for the stock zoom, then opens the zoom on row 3 through frmBaseGrid's
        ' private DoubleClickGrid. While the zoom is open, the handler copies its grid, adds 1 to
        ' Rouge 38's stock in Mag N, and closes with OK or Cancel.
        Dim zoom = Sub(f As Form, ok As Boolean)
                       Quand(Of slStock.frmStockConsult)(Sub(s)
                           z = Grille(s.Controls.OfType(Of C1FlexGrid)().Single())
                           Exec("UPDATE dbo.StockMag SET quantite = quantite + 1 WHERE idMag = @p0 AND idArt = @p1", j.m1, j.r38)
                           If ok Then s.AcceptButton.PerformClick() Else s.CancelButton.PerformClick()
                       End Sub)
                       GetType(Syvoza.slBaseGrid.frmBaseGrid).GetMethod("DoubleClickGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {3, 0})
                   End Sub
        Stock(j, Sub(f)
            Cherche(f)
            zoom(f, False)
            ' The stock of Botte in each store of the selection (store, colour, size, stock).
            Assert.Equal({"Mag N Rouge 38 6", "Mag N Rouge 40 2", "Mag S Noir 38 3", "Mag S Noir 40 0", "Mag S Rouge 38 1", "Mag S Rouge 40 0", "Total   12"},
                         z.Skip(1).Select(Function(l) l.Split("|"c)).Select(Function(x) String.Join(" ", x(0), x(1), x(2), x(6))))
            ' Closed: the grid stays; OK: searched again.
            Assert.StartsWith(B & "Botte|12|", Grille(f, "fgResult")(3))
            zoom(f, True)
            ' Each zoom added 1, so after OK the new search shows 12 + 2 = 14.
            Assert.StartsWith(B & "Botte|14|", Grille(f, "fgResult")(3))
        End Sub)
    End Sub
#End Region
End Class
