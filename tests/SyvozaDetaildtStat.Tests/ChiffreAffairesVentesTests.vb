Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports Xunit
Imports Syvoza.Detail.dtStat
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

''' <summary>
''' C.A. par vendeur (tickets) et évolution détaillée des ventes par magasin (statMag, objectifs) et
''' par client (statClient), par les écrans tels que le menu les ouvre.
''' </summary>
Public Class ChiffreAffairesVentesTests
    ''' <summary>
    ''' xUnit builds a fresh instance for each Fact, so every test gets its own two stores and its
    ''' rows never mix with another test's.
    ''' </summary>
    Private ReadOnly magA As Integer = NewMag("CA A"), magB As Integer = NewMag("CA B")

    Public Sub New()
        ' Runs before each test body and passes both stores to Selection; the screens below then
        ' show sales from either store (A on the 6th, B on the 7th).
        Selection(magA, magB)
    End Sub

    ''' <summary>
    ''' Vendeur 1 : 100 € (2 pièces, remise 10) et un échange de 20 € le 6 mars 2023 dans A, 240 € (5
    ''' pièces, remise 5) le 7 dans B, 500 € en avril ; vendeur 2, inactif : 40 € le 6. Rend leurs ids.
    ''' </summary>
    Private Function Vendeurs() As Integer()
        ' The array {True, False} yields two sellers in that order, so v(0) is active and v(1)
        ' inactive; SCOPE_IDENTITY returns each new id.
        Dim v = {True, False}.Select(Function(actif) CInt(Exec("INSERT INTO dbo.Vendeur (nom, prenom, actif) VALUES ('Vendeur', 'Jean', @p0); SELECT CAST(SCOPE_IDENTITY() AS int)", actif))).ToArray()
        Dim t1 = Ticket(magA, New Date(2023, 3, 6, 10, 0, 0), v(0), 100, 2, 10)
        ' Linked to t1 through prec, this 20 € ticket counts in all sales but not in real sales,
        ' so seller 1 shows 360 (100+20+240) against 340 (100+240).
        Ticket(magA, New Date(2023, 3, 6, 11, 0, 0), v(0), 20, 1, prec:=t1)
        Ticket(magB, New Date(2023, 3, 7, 10, 0, 0), v(0), 240, 5, 5)
        ' Falls in April, so every March range below leaves its 500 out.
        Ticket(magA, New Date(2023, 4, 3, 10, 0, 0), v(0), 500, 1)
        Ticket(magA, New Date(2023, 3, 6, 12, 0, 0), v(1), 40, 1)
        Return v
    End Function

    ''' <summary>
    ''' C.A. par vendeur sur mars 2023 : toutes ventes et ventes réelles, part du C.A., pièces, ventes,
    ''' moyennes, remise ; les vendeurs actifs seuls ; le zoom sur un mois au plus détaille par jour.
    ''' </summary>
    <Fact>
    Public Sub SyntCAVendeur_Ratios_DetailJours()
        Dim v = Vendeurs()
        Using frm As New frmSyntCAVendeur
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of ucDateRange)(f, "ucDateSel").InitValues(New Date(2023, 3, 1), New Date(2023, 3, 31))
                      Ctl(Of RadioButton)(f, "rbVentes").Checked = True
                      Ctl(Of CheckBox)(f, "chkAfficherUniquementLesVendeursActifs").Checked = False
                      Clic(f, "btSearch")
                      ' Rows are looked up by the value in column 17, which holds the seller id.
                      Dim g = Grille(f), r1 = Ligne(g, 17, v(0))
                      Assert.True(r1 < Ligne(g, 17, v(1)))
                      ' Seller 1: share 360/400 = 0.9; pieces 2+1+5 = 8 against 7 real; sales 3
                      ' against 2; 360/3 = 120 in column 10; pieces per sale 8/3 = 2.6667;
                      ' discount 10+5 = 15 at a rate of 15/(360+15) = 0.04.
                      Assert.Equal({360, 340, 0.9, 8, 7, 3, 2, 180, 170, 120, 170, 2.6667, 3.5, 2, 15, 0.04}, Vals(g, r1, Enumerable.Range(1, 16).ToArray()))
                      Assert.Equal({40, 0.1}, Vals(g, Ligne(g, 17, v(1)), 1, 3))
                      ' The totals include seller 2's real 40 € sale: 400/4 = 100 in column 10,
                      ' and the discount rate is 15/(400+15) ≈ 0.0361.
                      Assert.Equal({400, 133.3333, 100, 0.0361}, Vals(g, TotalRow(g), 1, 8, 10, 16))
                      Ctl(Of CheckBox)(f, "chkAfficherUniquementLesVendeursActifs").Checked = True
                      Clic(f, "btSearch")
                      ' Seller 2 appeared only because the box was unticked; with it ticked, only
                      ' seller 1 and the total row remain, and his share becomes 360/360 = 1.
                      Assert.Equal(2, g.Rows.Count - g.Rows.Fixed)
                      Assert.Equal({360, 1}, Vals(g, Ligne(g, 17, v(0)), 1, 3))
                      ' The range is one month, so the zoom opens the daily screen that the next
                      ' sub checks.
                      Zoom(f, Ligne(g, 17, v(0)))
                  End Sub,
                  Sub(f)
                      Dim g = Grille(f)
                      Assert.Equal("Détail du CA journalier", f.Text)
                      ' 6 March: 100+20 = 120 in all and 100 real, share 120/360 = 0.3333,
                      ' discount rate 10/(120+10) ≈ 0.0769.
                      Assert.Equal({120, 100, 0.3333, 3, 2, 2, 1, 120, 100, 60, 100, 1.5, 2, 1, 10, 0.0769}, Vals(g, Ligne(g, 0, New Date(2023, 3, 6)), Enumerable.Range(1, 16).ToArray()))
                      Assert.Equal({240, 0.6667}, Vals(g, Ligne(g, 0, New Date(2023, 3, 7)), 1, 3))
                      Assert.Equal(360, Vals(g, TotalRow(g), 1)(0))
                  End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Le détail suit la longueur de la plage : jusqu'à un an par semaine, au-delà par mois ; le zoom
    ''' d'une semaine ou d'un mois en montre les jours.
    ''' </summary>
    <Fact>
    Public Sub SyntCAVendeur_DetailSemainesMois()
        Dim v = Vendeurs()
        Dim jours = Sub(f As Form)
                        Dim g = Grille(f)
                        ' Checks the day rows, keyed by date in column 0, and the total row: real
                        ' sales of 100 on the 6th and 240 on the 7th, 340 in all; the same sub is
                        ' reused after both zooms.
                        Assert.Equal({100, 240, 340}, {6, 7, 0}.Select(Function(j) Vals(g, If(j = 0, TotalRow(g), Ligne(g, 0, New Date(2023, 3, j))), 2)(0)))
                    End Sub
        Using frm As New frmSyntCAVendeur
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      ' Three months give weekly detail and fifteen months give monthly detail;
                      ' each pass zooms on seller 1, and the later subs take the screens in that
                      ' order: weekly, its days, monthly, its days.
                      For Each debut In {New Date(2023, 1, 1), New Date(2022, 1, 1)}
                          Ctl(Of ucDateRange)(f, "ucDateSel").InitValues(debut, New Date(2023, 3, 31))
                          Clic(f, "btSearch")
                          Zoom(f, Ligne(Grille(f), 17, v(0)))
                      Next
                  End Sub,
                  Sub(f)
                      Assert.Equal("Détail du CA hebdomadaire", f.Text)
                      ' 6 and 7 March 2023 are the Monday and Tuesday of ISO week 10, so both
                      ' tickets land in one week row.
                      Dim g = Grille(f), r = Ligne(g, 0, "Semaine 10 2023")
                      Assert.Equal({360, 340}, Vals(g, r, 1, 2))
                      Zoom(f, r)
                  End Sub,
                  jours,
                  Sub(f)
                      Assert.Equal("Détail du CA mensuel", f.Text)
                      Dim g = Grille(f), r = Ligne(g, 0, New Date(2023, 3, 1))
                      ' One data row for March besides the total, because April's ticket is
                      ' outside the range.
                      Assert.Equal(2, g.Rows.Count - g.Rows.Fixed)
                      Assert.Equal({360, 340}, Vals(g, r, 1, 2))
                      Zoom(f, r)
                  End Sub,
                  jours)
        End Using
    End Sub

    ''' <summary>
    ''' Evolution détaillée par magasin sur 2021, 2022 et 2023 : C.A., marge, taux de marque, objectif
    ''' et réalisation, passages, transformation, pièces, ventes, pièces par vente, panier moyen et
    ''' leurs évolutions, chaque magasin sur sa ligne ; menu des colonnes ; graphe ; zoom par mois.
    ''' </summary>
    <Fact>
    Public Sub VentesEvolutionMag_TroisAnnees_Colonnes_Graphe_Mois()
        ' The 2020 row lies outside the three years asked for, so none of its 5000 shows; the
        ' asserts bear out the argument order after the date: sales, sales excluding VAT,
        ' purchases, pieces, sales count, passages.
        StatJour(magA, New Date(2020, 3, 6), 5000, 4000, 1, 1, 1, 1)
        StatJour(magA, New Date(2021, 3, 6), 800, 640, 400, 8, 4, 40)
        StatJour(magA, New Date(2022, 3, 6), 1000, 800, 500, 10, 4, 50)
        StatJour(magA, New Date(2023, 3, 6), 1500, 1200, 600, 15, 9, 60)
        StatJour(magB, New Date(2022, 3, 6), 400, 300, 200, 4, 2, 10)
        StatJour(magB, New Date(2023, 3, 6), 200, 150, 100, 2, 1, 10)
        Exec("INSERT INTO dbo.Objectif (idMag, date, montant) VALUES (@p0, @p1, 1200)", magA, New Date(2023, 3, 6))
        Using frm As New frmVentesEvolutionMag
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of CheckBox)(f, "chkOnlyTwoPeriods").Checked = False
                      Ctl(Of RadioButton)(f, "rbAnnee").Checked = True
                      Ctl(Of DateTimePicker)(f, "dtpAnnee").Value = New Date(2023, 1, 1)
                      Clic(f, "btSearch")
                      Dim g = Grille(f), a = Ligne(g, 0, magA)
                      ' Store A 2023: evolutions (1500−800)/800 = 0.875 and (1500−1000)/1000 =
                      ' 0.5; margin 1200−600 = 600, up 1.5 on 240 and 1 on 300; coefficients
                      ' 800/400, 1000/500 and 1500/600 give 2, 2, 2.5; target reached 1500/1200 =
                      ' 1.25.
                      Assert.Equal({1500, 0.875, 0.5, 600, 1.5, 1, 2, 2, 2.5, 1200, 1.25}, Vals(g, a, 4, 6, 7, 10, 12, 13, 14, 15, 16, 22, 23))
                      ' Passages 60, up 0.5 and 0.2; transformation 9/60 = 0.15 against 4/40 and
                      ' 4/50; pieces 15, sales 9, pieces per sale 15/9, average basket 1500/9.
                      Assert.Equal({60, 0.5, 0.2, 0.15, 0.5, 0.875, 15, 0.875, 0.5, 9, 1.25, 1.25, 1.6667, 166.6667},
                                   Vals(g, a, 27, 29, 30, 33, 35, 36, 39, 41, 42, 45, 47, 48, 51, 55))
                      ' B has no 2021 row, so its evolution against that year is 0; against 2022
                      ' it is (200−400)/400 = −0.5.
                      Assert.Equal({200, 0, -0.5, 0.1, -0.5}, Vals(g, Ligne(g, 0, magB), 4, 6, 7, 33, 36))
                      ' Totals sum both stores per year (800, 1000+400, 1500+200) and recompute
                      ' the ratios from those sums: 10 sales over 70 passages = 0.1429, and
                      ' 1700/10 = 170.
                      Assert.Equal({800, 1400, 1700, 1.125, 0.2143, 70, 0.1429, 0.4286, 170}, Vals(g, TotalRow(g), 2, 3, 4, 6, 7, 27, 33, 35, 55))
                      Clic(f, "btGraph")
                      ' The column menu is a private field of the frmBaseGrid base, read by
                      ' reflection, so the field name here must match it exactly.
                      Dim menu = CType(GetType(Syvoza.slBaseGrid.frmBaseGrid).GetField("stBarMnuColSel", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), RibbonMenu)
                      Dim passages = menu.Items.OfType(Of RibbonToggleButton)().First(Function(b) b.Text = "Passages")
                      For Each vu In {True, False, True}
                          passages.Pressed = vu
                          ' The Passages toggle hides or shows the passages column and its
                          ' evolution column together.
                          Assert.Equal(vu, g.Cols(27).Visible AndAlso g.Cols(29).Visible)
                      Next
                      Zoom(f, a)
                  End Sub,
                  Sub(f) Assert.Equal("Evolution du C.A. Magasin", Assert.IsType(Of frmGraph)(f).Text),
                  Sub(f)
                      Dim g = Grille(f)
                      ' Twelve month rows plus one more row besides the fixed ones.
                      Assert.Equal(12, g.Rows.Count - g.Rows.Fixed - 1)
                      ' March carries the whole year's sales because every ticket is on 6 March;
                      ' January is empty and shows 0.
                      Assert.Equal({1500, 0.875, 0.5, 60, 1.25}, Vals(g, Ligne(g, 0, 3), 4, 6, 7, 27, 23))
                      Assert.Equal({0, 0}, Vals(g, Ligne(g, 0, 1), 4, 6))
                  End Sub)
        End Using
    End Sub

    ''' <summary>Taux de marge (ventes / achats) et pièces par vente se montrent en coefficients.</summary>
    <Fact>
    Public Sub VentesEvolutionMag_TauxMargeEtPiecesParVente_EnCoefficients()
        StatJour(magA, New Date(2023, 3, 6), 1500, 1200, 600, 15, 9, 60)
        Using frm As New frmVentesEvolutionMag
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of CheckBox)(f, "chkOnlyTwoPeriods").Checked = False
                      Ctl(Of RadioButton)(f, "rbAnnee").Checked = True
                      Ctl(Of DateTimePicker)(f, "dtpAnnee").Value = New Date(2023, 1, 1)
                      Clic(f, "btSearch")
                      Dim g = Grille(f), a = Ligne(g, 0, magA)
                      ' Both values appear with a decimal comma and two places: 1500/600 = 2.50
                      ' and 15/9 = 1.67.
                      Assert.Equal({"2,50", "1,67"}, {g.GetDataDisplay(a, 16), g.GetDataDisplay(a, 51)})
                  End Sub)
        End Using
    End Sub

    ''' <summary>Evolution détaillée par client sur deux périodes choisies (statClient), ventes hors période exclues.</summary>
    <Fact>
    Public Sub VentesEvolutionClient_DeuxPeriodes()
        ' The select ignores i, so two distinct entities are made, and each then gets a Client
        ' row.
        Dim c = {1, 2}.Select(Function(i) NewFournMag(3, "Client")).ToArray()
        For Each id In c
            Exec("INSERT INTO dbo.Client (id) VALUES (@p0)", id)
        Next
        gClientSelector.Refresh()
        gClientSelector.SetSelection(c)
        ' The July 2022 row of 999 lies between the two periods and must not show anywhere.
        For Each s In {(c(0), New Date(2022, 5, 1), 200D, 160D, 100D, 4D, 2), (c(0), New Date(2022, 7, 1), 999D, 999D, 1D, 1D, 1),
                       (c(0), New Date(2023, 5, 1), 300D, 240D, 150D, 6D, 3), (c(1), New Date(2023, 2, 1), 50D, 40D, 20D, 1D, 1)}
            Exec("INSERT INTO dbo.StatClient (idClient, date, totVente, totVenteHT, totAchat, nbrArticle, nbrVente) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                 s.Item1, s.Item2, s.Item3, s.Item4, s.Item5, s.Item6, s.Item7)
        Next
        Using frm As New frmVentesEvolutionClient
            Jouer(Function() frm.ShowDialog(),
                  Sub(f)
                      Ctl(Of CheckBox)(f, "chkOnlyTwoPeriods").Checked = True
                      Ctl(Of RadioButton)(f, "rbPeriodes").Checked = True
                      Ctl(Of ucDateRange)(f, "udPeriode1").InitValues(New Date(2022, 1, 1), New Date(2022, 6, 30))
                      Ctl(Of ucDateRange)(f, "udPeriode2").InitValues(New Date(2023, 1, 1), New Date(2023, 6, 30))
                      Clic(f, "btSearch")
                      Dim g = Grille(f)
                      Assert.Equal("Client", g.Cols(1).Caption)
                      ' Client 1: 200 → 300, up 0.5; margin 160−100 = 60 and 240−150 = 90;
                      ' coefficient 2 both times, evolution 0; pieces 4 → 6, sales 2 → 3, basket
                      ' 100 both times.
                      Assert.Equal({200, 300, 0.5, 60, 90, 0.5, 2, 2, 0, 4, 6, 0.5, 2, 3, 0.5, 100, 100, 0},
                                   Vals(g, Ligne(g, 0, c(0)), 2, 3, 5, 8, 9, 11, 14, 15, 17, 37, 38, 40, 43, 44, 46, 53, 54, 56))
                      ' Client 2 had nothing in the first period, so its evolution stays 0.
                      Assert.Equal({0, 50, 0}, Vals(g, Ligne(g, 0, c(1)), 2, 3, 5))
                      ' 350 = 300+50, and (350−200)/200 = 0.75.
                      Assert.Equal({200, 350, 0.75}, Vals(g, TotalRow(g), 2, 3, 5))
                  End Sub)
        End Using
    End Sub
End Class
