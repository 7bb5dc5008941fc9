Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit
Imports Syvoza.Detail.dtStat
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

''' <summary>Données et conduite des écrans des tests du chiffre d'affaires.</summary>
Friend Module CAJeu
#Region "Données"
    ''' <summary>Un magasin vu du poste 1.</summary>
    Friend Function NewMag(nom As String) As Integer
        Dim id = NewFournMag(2, nom)
        Exec("INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1)", id)
        Return id
    End Function

    Friend Sub Selection(ParamArray ids() As Integer)
        gMagSelector.Refresh()
        gMagSelector.SetSelection(ids)
    End Sub

    ''' <summary>Les totaux d'un jour d'un magasin (T.V.A. 1 : ca - ht).</summary>
    Friend Sub StatJour(idMag As Integer, d As Date, ca As Decimal, ht As Decimal, achat As Decimal, pieces As Decimal, ventes As Integer, passages As Integer)
        Exec("INSERT INTO dbo.StatMag (idMag, date, totVente, totVenteHT, totAchat, nbrArticle, nbrVente, nbrPassage, montantTVA1) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p2 - @p3)",
             idMag, d, ca, ht, achat, pieces, ventes, passages)
    End Sub

    ''' <summary>
    ''' Un ticket à l'heure h, dans la caisse du jour du magasin : une ligne de qtt pièces et sa remise,
    ''' un règlement (mode 1 espèces, 2 chèque, 3 carte, 4 dépense) ; opt 1 : règlement seul ; prec : échange.
    ''' </summary>
    Friend Function Ticket(idMag As Integer, h As Date, idVendeur As Integer, montant As Decimal, qtt As Decimal,
                                     Optional remise As Decimal = 0, Optional mode As Integer = 1, Optional opt As Integer = 0, Optional prec As Object = Nothing) As Integer
        Dim idCaisse = Exec("SELECT id FROM dbo.Caisse WHERE idMag = @p0 AND date = @p1", idMag, h.Date)
        If idCaisse Is Nothing Then idCaisse = Exec("INSERT INTO dbo.Caisse (idMag, date) VALUES (@p0, @p1); SELECT CAST(SCOPE_IDENTITY() AS int)", idMag, h.Date)
        Dim id = CInt(Exec("INSERT INTO dbo.Ticket (idCaisse, idVendeur, montant, optionTicket, heure, idPreviousTicket) VALUES (@p0, @p1, @p2, @p3, @p4, CAST(@p5 AS int)); SELECT CAST(SCOPE_IDENTITY() AS int)",
                           idCaisse, idVendeur, montant, opt, h, prec))
        Exec("INSERT INTO dbo.TicketLigne (idTicket, idArt, quantite, prixVente, remise) VALUES (@p0, 0, @p1, @p2, @p3)", id, qtt, montant / qtt, remise)
        Exec("INSERT INTO dbo.TicketReglement (idTicket, mode, montant) VALUES (@p0, @p1, @p2)", id, mode, montant)
        Return id
    End Function
#End Region

#Region "Ecrans"
    ''' <summary>
    ''' Ouvre l'écran par ouvrir (l'appel du menu) ; chaque fenêtre qui s'affiche ensuite (l'écran, ses
    ''' détails, ses questions) reçoit l'action suivante, puis se ferme. Une erreur est relancée après.
    ''' </summary>
    Friend Sub Jouer(ouvrir As Func(Of DialogResult), ParamArray actions() As Action(Of Form))
        ' Une minuterie par fenêtre : celle qui agit attend que sa fenêtre se ferme (Mono ne relance
        ' pas une minuterie occupée).
        Dim vues As New HashSet(Of Form), n = 0, erreur As Exception = Nothing
        Dim timers = actions.Select(Function(a, k) New Timer With {.Interval = 50}).ToList()
        For k = 0 To actions.Length - 1
            Dim i = k
            AddHandler timers(i).Tick, Sub()
                                           If n <> i Then Return
                                           Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso Not vues.Contains(x))
                                           If f Is Nothing Then Return
                                           vues.Add(f) : n += 1 : timers(i).Stop()
                                           Try
                                               Application.DoEvents()
                                               actions(i)(f)
                                           Catch ex As Exception
                                               If erreur Is Nothing Then erreur = ex
                                           End Try
                                           If f.DialogResult = DialogResult.None Then f.Close()
                                       End Sub
            timers(i).Start()
        Next
        ouvrir()
        timers.ForEach(Sub(t) t.Dispose())
        If erreur IsNot Nothing Then ExceptionDispatchInfo.Capture(erreur).Throw()
        Assert.Equal(actions.Length, n)
    End Sub

    Friend Function Ctl(Of T As Control)(f As Control, nom As String) As T
        Return CType(f.Controls.Find(nom, True)(0), T)
    End Function

    Friend Sub Clic(f As Form, nom As String)
        Ctl(Of Button)(f, nom).PerformClick()
    End Sub

    ''' <summary>Clique le bouton (de la fenêtre ou d'un de ses panneaux) qui porte ce texte.</summary>
    Friend Sub Bouton(c As Control, texte As String)
        Dim tous = Function(x As Control) x.Controls.Cast(Of Control)()
        Dim bts = tous(c).Concat(tous(c).SelectMany(tous)).OfType(Of Button)()
        bts.First(Function(bt) bt.Text = texte).PerformClick()
    End Sub

    Friend Function Grille(f As Form) As C1FlexGrid
        Return Ctl(Of C1FlexGrid)(f, "fgResult")
    End Function

    ''' <summary>La ligne de données dont la colonne col montre valeur (en texte).</summary>
    Friend Function Ligne(g As C1FlexGrid, col As Integer, valeur As Object) As Integer
        For r = g.Rows.Fixed To g.Rows.Count - 1
            If Not g.Rows(r).IsNode AndAlso CStr(g(r, col)) = CStr(valeur) Then Return r
        Next
        Throw New Xunit.Sdk.XunitException("pas de ligne " & CStr(valeur))
    End Function

    Friend Function TotalRow(g As C1FlexGrid) As Integer
        Return Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed).Single(Function(r) g.Rows(r).IsNode)
    End Function

    ''' <summary>Les valeurs des colonnes cols de la ligne r, arrondies à 4 décimales.</summary>
    Friend Function Vals(g As C1FlexGrid, r As Integer, ParamArray cols() As Integer) As Double()
        Return cols.Select(Function(c) Math.Round(CDbl(If(g(r, c), 0)), 4)).ToArray()
    End Function

    ''' <summary>Double-clic sur la cellule (r, c) : le zoom de l'écran.</summary>
    Friend Sub Zoom(f As Form, r As Integer, Optional c As Integer = 0)
        Grille(f).Select(r, c)
        GetType(Syvoza.slBaseGrid.frmBaseGrid).GetMethod("DoubleClickGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {r, c})
    End Sub
#End Region
End Module

''' <summary>
''' Chiffre d'affaires et passages, par les écrans tels que le menu les ouvre, sur des magasins,
''' jours (statMag), tickets (lignes, règlements), passages et vendeurs que chaque test crée.
''' </summary>
Public Class ChiffreAffairesTests
    Private ReadOnly magA As Integer = NewMag("CA A"), magB As Integer = NewMag("CA B")

    Public Sub New()
        Selection(magA, magB)
    End Sub

    ''' <summary>
    ''' Synthèse des ventes par magasin sur mars 2023, tous groupes de colonnes : C.A. et T.V.A. de
    ''' statMag, ventes réelles (sans échange ni acompte), remises et paiements des tickets ; le
    ''' zoom d'un magasin montre ses jours, où les passages d'un jour se corrigent (UpdatePassage).
    ''' </summary>
    <Fact>
    Public Sub CASyntVente_ParMagasin_ZoomPassages()
        Dim d1 = New Date(2023, 3, 6), d2 = New Date(2023, 3, 7)
        StatJour(magA, d1, 120, 100, 60, 3, 2, 10)
        StatJour(magA, d2, 240, 200, 100, 5, 1, 0)
        StatJour(magA, New Date(2023, 4, 1), 999, 900, 1, 1, 1, 1)
        StatJour(magB, d1, 60, 50, 30, 1, 1, 4)
        Dim t1 = Ticket(magA, d1.AddHours(10), 0, 100, 2, 10, 1)
        Ticket(magA, d1.AddHours(11), 0, 20, 1, 0, 3, prec:=t1)
        Ticket(magA, d2.AddHours(10), 0, 240, 5, 5, 2)
        Dim t4 = Ticket(magB, d1.AddHours(10), 0, 60, 1, 0, 3, opt:=1)
        Exec("INSERT INTO dbo.TicketReglement (idTicket, mode, montant) VALUES (@p0, 4, 15)", t4)
        Using frm As New frmCASyntVente
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Dim per = frm.ucSelectPeriode1
                      per.Controls.OfType(Of RadioButton)().First(Function(rb) rb.Text = "Période").Checked = True
                      per.Controls.OfType(Of ucDateRange)().First().InitValues(New Date(2023, 3, 1), New Date(2023, 3, 31))
                      Ctl(Of ComboBox)(f, "cbGroupBy").SelectedValue = CInt(frmCASyntVente.GroupByEnum.magasin)
                      For Each chk In {"chkDisplayAchats", "chkDisplayVentesReel", "chkDisplayReduc", "chkDisplayInfoComptables", "chkDisplayPassages"}
                          Ctl(Of CheckBox)(f, chk).Checked = True
                      Next
                      Clic(f, "btSearch")
                      Dim g = Grille(f), a = Ligne(g, 0, magA), b = Ligne(g, 0, magB), tot = TotalRow(g)
                      ' C.A., H.T., T.V.A. (1), achats, taux de marque, marge, % marge, pièces, ventes, passages, réalisation
                      Assert.Equal({360, 300, 60, 60, 160, 2.25, 140, 0.4667, 8, 3, 10, 0.3},
                                   Vals(g, a, 3, 4, 5, 6, 13, 14, 15, 16, 17, 18, 21, 22))
                      ' ventes réelles (T1, T3), pièces, ventes ; remise et coef. ; jours, jour moyen ; espèces, chèque, carte, dépenses
                      Assert.Equal({340, 7, 2, 15, 4, 2, 180, 100, 240, 20, 0}, Vals(g, a, 23, 24, 25, 28, 29, 30, 12, 32, 33, 34, 35))
                      Assert.Equal(New Date(2023, 3, 7), CDate(g(a, 31)))
                      Assert.Equal({60, 0, 0, 0, 60, 15, 0.25}, Vals(g, b, 3, 23, 25, 32, 34, 35, 22))
                      ' Total : parts de C.A., jour moyen 420 / 3 jours, réalisation (3 + 1) / 14
                      Assert.Equal({420, 1, 140, 9, 4, 14, 0.2857}, Vals(g, tot, 3, 11, 12, 17, 18, 21, 22))
                      Assert.Equal(0.8571, Vals(g, a, 11)(0))
                      Assert.True(g.Cols(6).Visible)
                      Assert.False(g.Cols(7).Visible)
                      Zoom(f, a)
                      Assert.Equal(2, gMagSelector.SelectedElemCount)
                  End Sub,
                  Sub(f)
                      ' Le magasin seul, par jour ; passages du 7 : 8, réalisation 1 / 8.
                      Assert.Equal(magA, gMagSelector.MonoSelection)
                      Dim g = Grille(f), r = Ligne(g, 2, d2)
                      Assert.Equal(2, g.Rows.Count - g.Rows.Fixed - 1)
                      Assert.Equal({240, 0}, Vals(g, r, 3, 21))
                      Zoom(f, r, 21)
                      Assert.Equal({240, 8, 0.125}, Vals(g, r, 3, 21, 22))
                      Assert.Equal({18, 0.1667}, Vals(g, TotalRow(g), 21, 22))
                  End Sub,
                  Sub(f)
                      Assert.Equal("Nombre de passages", f.Text)
                      f.Controls.OfType(Of NumericUpDown)().First().Value = 8
                      Bouton(f, "OK")
                  End Sub)
        End Using
        Assert.Equal(8, CInt(Exec("SELECT nbrPassage FROM dbo.StatMag WHERE idMag = @p0 AND date = @p1", magA, d2)))
        Assert.Equal(2, gMagSelector.SelectedElemCount)
    End Sub
    ''' <summary>
    ''' Par mois sur l'année 2023 (mars, avril ; 2022 et 2024 hors période), le zoom d'un mois montre par
    ''' jour la semaine de son premier jour ; par année sur une plage étendue aux années entières, le
    ''' zoom d'une année montre ses mois.
    ''' </summary>
    <Fact>
    Public Sub CASyntVente_MoisEtAnnees_Zooms()
        StatJour(magA, New Date(2023, 3, 6), 120, 100, 60, 3, 2, 10)
        StatJour(magA, New Date(2023, 4, 1), 999, 900, 500, 9, 4, 0)
        StatJour(magB, New Date(2022, 12, 31), 300, 250, 100, 2, 1, 0)
        StatJour(magB, New Date(2024, 1, 1), 77, 70, 30, 1, 1, 0)
        Dim ca = Function(g As C1FlexGrid, d As Date) Vals(g, Ligne(g, 2, d), 3)(0)
        Using frm As New frmCASyntVente
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Dim per = frm.ucSelectPeriode1, rbs = per.Controls.OfType(Of RadioButton)()
                      rbs.First(Function(rb) rb.Text = "Période").Checked = True
                      rbs.First(Function(rb) rb.Text = "Année").Checked = True
                      per.Controls.OfType(Of DateTimePicker)().First().Value = New Date(2023, 6, 1)
                      Ctl(Of ComboBox)(f, "cbGroupBy").SelectedValue = CInt(frmCASyntVente.GroupByEnum.mois)
                      Clic(f, "btSearch")
                      Dim g = Grille(f)
                      Assert.Equal(12, g.Rows.Count - g.Rows.Fixed - 1)
                      Assert.Equal({120, 999, 0, 1119}, {ca(g, New Date(2023, 3, 1)), ca(g, New Date(2023, 4, 1)), ca(g, New Date(2023, 1, 1)), Vals(g, TotalRow(g), 3)(0)})
                      Zoom(f, Ligne(g, 2, New Date(2023, 4, 1)))
                      rbs.First(Function(rb) rb.Text = "Période").Checked = True
                      per.Controls.OfType(Of ucDateRange)().First().InitValues(New Date(2022, 5, 1), New Date(2024, 2, 1))
                      Ctl(Of ComboBox)(f, "cbGroupBy").SelectedValue = CInt(frmCASyntVente.GroupByEnum.annee)
                      Clic(f, "btSearch")
                      Assert.Equal({300, 1119, 77, 1496}, {ca(g, New Date(2022, 1, 1)), ca(g, New Date(2023, 1, 1)), ca(g, New Date(2024, 1, 1)), Vals(g, TotalRow(g), 3)(0)})
                      Zoom(f, Ligne(g, 2, New Date(2023, 1, 1)))
                  End Sub,
                  Sub(f)
                      ' Semaine du 27 mars au 2 avril 2023 : le 1er avril seul a des ventes.
                      Dim g = Grille(f)
                      Assert.Equal(2, g.Rows.Count - g.Rows.Fixed)
                      Assert.Equal(999, ca(g, New Date(2023, 4, 1)))
                  End Sub,
                  Sub(f)
                      Dim g = Grille(f)
                      Assert.Equal(13, g.Rows.Count - g.Rows.Fixed)
                      Assert.Equal({120, 999}, {ca(g, New Date(2023, 3, 1)), ca(g, New Date(2023, 4, 1))})
                  End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Evolution du C.A. des magasins sur 2021, 2022 et 2023 : montants, jours, évolutions (0 sur une
    ''' base nulle) et celles du total refaites sur ses sommes ; graphe ; zoom magasin, mois, jours.
    ''' </summary>
    <Fact>
    Public Sub CAEvolution_TroisAnnees_MoisJours_Graphe()
        StatJour(magA, New Date(2021, 3, 6), 100, 80, 0, 1, 1, 0)
        StatJour(magA, New Date(2022, 3, 6), 150, 120, 0, 1, 1, 0)
        StatJour(magA, New Date(2023, 3, 6), 300, 250, 0, 1, 1, 0)
        StatJour(magA, New Date(2023, 5, 2), 100, 80, 0, 1, 1, 0)
        StatJour(magB, New Date(2023, 3, 6), 50, 40, 0, 1, 1, 0)
        Using frm As New frmCAEvolution
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of RadioButton)(f, "rbAnnee").Checked = True
                      Ctl(Of DateTimePicker)(f, "dtpAnnee").Value = New Date(2023, 1, 1)
                      Clic(f, "btSearch")
                      Dim g = Grille(f), a = Ligne(g, 0, magA)
                      Assert.Equal({100, 1, 150, 1, 0.5, 400, 2, 3, 1.6667}, Vals(g, a, 2, 3, 4, 5, 6, 7, 8, 9, 10))
                      Assert.Equal({0, 0, 50, 0, 0}, Vals(g, Ligne(g, 0, magB), 2, 4, 7, 9, 10))
                      Assert.Equal({100, 150, 0.5, 450, 3.5, 2}, Vals(g, TotalRow(g), 2, 4, 6, 7, 9, 10))
                      Clic(f, "btGraph")
                      Zoom(f, a)
                  End Sub,
                  Sub(f) Assert.StartsWith("Evolution du chiffre d'affaire", Assert.IsType(Of frmGraph)(f).Text),
                  Sub(f)
                      Dim g = Grille(f), mars = Ligne(g, 0, 3)
                      Assert.Equal({100, 1, 150, 1, 0.5, 300, 1, 2, 1}, Vals(g, mars, 2, 3, 4, 5, 6, 7, 8, 9, 10))
                      Assert.Equal({0, 0, 100}, Vals(g, Ligne(g, 0, 5), 2, 4, 7))
                      Zoom(f, mars)
                  End Sub,
                  Sub(f)
                      Dim g = Grille(f)
                      Assert.Equal(31, g.Rows.Count - g.Rows.Fixed - 1)
                      Assert.Equal({100, 150, 0.5, 300, 2, 1}, Vals(g, Ligne(g, 0, 6), 2, 4, 6, 7, 9, 10))
                  End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Le zoom d'un magasin cherche en s'ouvrant : son export, sa barre d'état et son graphe (F6) sont
    ''' ceux d'une recherche faite.
    ''' </summary>
    <Fact>
    Public Sub CAEvolution_ZoomMagasin_ActionsDuResultat()
        StatJour(magA, New Date(2023, 3, 6), 300, 250, 0, 1, 1, 0)
        Using frm As New frmCAEvolution
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of RadioButton)(f, "rbAnnee").Checked = True
                      Ctl(Of DateTimePicker)(f, "dtpAnnee").Value = New Date(2023, 1, 1)
                      Clic(f, "btSearch")
                      Zoom(f, Ligne(Grille(f), 0, magA))
                  End Sub,
                  Sub(f)
                      Dim items = Ctl(Of StatusStrip)(f, "C1StatusBar1").Items.Cast(Of ToolStripItem)()
                      Dim menu = items.OfType(Of ToolStripDropDownItem)().SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripItem)())
                      Assert.True(menu.Single(Function(i) i.Text = "Exporter la grille...").Enabled)
                      Assert.Contains(items, Function(i) i.Text.Contains("ligne(s)"))
                      GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.F6)})
                  End Sub,
                  Sub(f) Assert.IsType(Of frmGraph)(f))
        End Using
    End Sub

    ''' <summary>Trois périodes choisies : le zoom d'un magasin montre, jour par jour, les trois périodes côte à côte.</summary>
    <Fact>
    Public Sub CAEvolution_TroisPeriodes_ZoomJours()
        For a = 2021 To 2023
            StatJour(magA, New Date(a, 3, 6), 50 * (a - 2019), 1, 0, 1, 1, 0)
        Next
        StatJour(magA, New Date(2023, 3, 11), 999, 900, 0, 1, 1, 0)
        Using frm As New frmCAEvolution
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of RadioButton)(f, "rbPeriodes").Checked = True
                      For p = 1 To 3
                          Ctl(Of ucDateRange)(f, "udPeriode" & p).InitValues(New Date(2020 + p, 3, 1), New Date(2020 + p, 3, 10))
                      Next
                      Clic(f, "btSearch")
                      Dim g = Grille(f)
                      Assert.Equal({100, 150, 0.5, 200, 1, 0.3333}, Vals(g, Ligne(g, 0, magA), 2, 4, 6, 7, 9, 10))
                      Zoom(f, Ligne(g, 0, magA))
                  End Sub,
                  Sub(f)
                      Dim g = Grille(f), r = Ligne(g, 3, New Date(2021, 3, 6).ToString("ddd dd/MM/yyyy"))
                      Assert.Equal(10, g.Rows.Count - g.Rows.Fixed - 1)
                      Assert.Equal(New Date(2023, 3, 6).ToString("ddd dd/MM/yyyy"), CStr(g(r, 8)))
                      Assert.Equal({100, 150, 200, 1, 0.3333}, Vals(g, r, 2, 4, 7, 9, 10))
                      Assert.Equal({100, 150, 200}, Vals(g, TotalRow(g), 2, 4, 7))
                  End Sub)
        End Using
    End Sub
    ''' <summary>
    ''' Evolution des passages sur trois années : passages, ventes, taux de transformation et leurs
    ''' évolutions ; le taux du total ne compte que les ventes des magasins qui ont des passages ;
    ''' graphe des passages ; zoom magasin, mois, jours.
    ''' </summary>
    <Fact>
    Public Sub PassageEvolution_TroisAnnees_Transformation()
        StatJour(magA, New Date(2021, 3, 6), 1, 1, 0, 1, 20, 100)
        StatJour(magA, New Date(2022, 3, 6), 1, 1, 0, 1, 30, 200)
        StatJour(magA, New Date(2023, 3, 6), 1, 1, 0, 1, 50, 250)
        StatJour(magB, New Date(2023, 3, 6), 1, 1, 0, 1, 5, 0)
        Using frm As New frmPassageEvolution
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of RadioButton)(f, "rbAnnee").Checked = True
                      Ctl(Of DateTimePicker)(f, "dtpAnnee").Value = New Date(2023, 1, 1)
                      Clic(f, "btSearch")
                      Dim g = Grille(f), a = Ligne(g, 0, magA)
                      Assert.Equal({100, 20, 0.2, 1, 200, 30, 0.15, 1, 1, -0.25, 250, 50, 0.2, 1, 1.5, 0.25, 0, 0.3333}, Vals(g, a, Enumerable.Range(2, 18).ToArray()))
                      Assert.Equal({0, 5, 0}, Vals(g, Ligne(g, 0, magB), 12, 13, 14))
                      Assert.Equal({100, 0.2, 250, 55, 0.2, 0.3333}, Vals(g, TotalRow(g), 2, 4, 12, 13, 14, 19))
                      Clic(f, "btGraph")
                      Zoom(f, a)
                  End Sub,
                  Sub(f) Bouton(f, "Passages"),
                  Sub(f) Assert.StartsWith("Evolution des passages", Assert.IsType(Of frmGraph)(f).Text),
                  Sub(f)
                      Dim g = Grille(f), mars = Ligne(g, 0, 3)
                      Assert.Equal({100, 1, 200, 1, 250, 1}, Vals(g, mars, 2, 5, 6, 9, 12, 15))
                      Zoom(f, mars)
                  End Sub,
                  Sub(f)
                      Dim g = Grille(f)
                      Assert.Equal({100, 20, 200, 30, 250, 50, 0.2}, Vals(g, Ligne(g, 0, 6), 2, 3, 6, 7, 12, 13, 14))
                  End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Passages par heure (dbo.passage), tickets de vente (hors règlements seuls) et C.A. (statVente)
    ''' des magasins choisis (heures de vente sur 3 ou 4 chiffres) ; seules les heures qui ont des passages ;
    ''' taux du total : ventes / passages.
    ''' </summary>
    <Fact>
    Public Sub PassageRepart_ParHeure()
        Dim j = New Date(2023, 3, 6)
        Selection(magA)
        Ticket(magA, j.AddHours(9.25), 0, 40, 2)
        Ticket(magA, j.AddHours(9.5), 0, 25, 1, opt:=1)
        Ticket(magA, j.AddHours(10.5), 0, 30, 1)
        Ticket(magA, j.AddHours(11), 0, 15, 1)
        Ticket(magB, j.AddHours(9.25), 0, 70, 1)
        For Each p In {(magA, 9, 10), (magA, 10, 20), (magB, 9, 50)}
            Exec("INSERT INTO dbo.Passage (idCaisse, heure, cnt) SELECT id, @p1, @p2 FROM dbo.Caisse WHERE idMag = @p0 AND date = @p3", p.Item1, j.AddHours(p.Item2), p.Item3, j)
        Next
        For Each v In {("0915", 2D, 20D), ("930", 1D, 10D), ("1030", 1D, 30D), ("1100", 1D, 15D)}
            Exec("INSERT INTO dbo.StatVente (idMag, idArt, idMod, date, heure, quantite, prixAchat, prixVente) VALUES (@p0, 0, 0, @p1, @p2, @p3, 1, @p4)", magA, j, v.Item1, v.Item2, v.Item3)
        Next
        Using frm As New frmPassageRepart
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of ucDateRange)(f, "UcDateRange1").InitValues(j, j)
                      Clic(f, "btSearch")
                      Dim g = Grille(f)
                      Assert.Equal(2, g.Rows.Count - g.Rows.Fixed - 1)
                      Assert.Equal({10, 1, 0.1, 50}, Vals(g, Ligne(g, 0, 9), 1, 2, 3, 4))
                      Assert.Equal({20, 1, 0.05, 30}, Vals(g, Ligne(g, 0, 10), 1, 2, 3, 4))
                      Assert.Equal({30, 2, 0.0667, 80}, Vals(g, TotalRow(g), 1, 2, 3, 4))
                  End Sub)
        End Using
    End Sub
End Class
