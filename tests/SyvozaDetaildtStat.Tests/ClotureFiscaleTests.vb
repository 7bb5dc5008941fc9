Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit
Imports Syvoza.Detail.dtStat
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools

''' <summary>
''' Fiscal closing through frmClotureFiscale, frmVisualisationFiscale and ClotureMgr, opened as the
''' main menu opens them. The closing tests enter the fiscal year's start as 2019-01-01 (Ex): for the
''' program the current year is 2019 and the previous one 2018 whatever today is, and no other test's
''' tickets fall in them. Each test makes its own stores (an open workstation each, seen from poste 1);
''' Dispose takes them out of poste 1's view, drops their running totals and restores the options.
''' </summary>
Public Class ClotureFiscaleTests
    Implements IDisposable

    Private Shared ReadOnly Ex As New Date(2019, 1, 1), Debut2018 As New Date(2018, 1, 1)
    Private ReadOnly Mags As New List(Of Integer)
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Opts As New Dictionary(Of String, Object)

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        For Each o In [Enum].GetNames(GetType(cMiscOpt.MiscOpt))
            Opts(o) = Exec("SELECT valeur FROM dbo.globalOpt WHERE cle = @p0", o)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each m In Mags
            Exec("DELETE FROM dbo.magView WHERE idMag = @p0; UPDATE dbo.Poste SET isClosed = @p1 WHERE idMag = @p0; DELETE FROM dbo.TotalPeriode WHERE idMag = @p0 AND typePeriode IN (1, 2)", m, True)
        Next
        For Each o In Opts
            Opt(o.Key, o.Value)
        Next
        gMagSelector.Refresh()
    End Sub

    Private Shared Sub Opt(cle As String, valeur As Object)
        Exec("DELETE FROM dbo.globalOpt WHERE cle = @p0", cle)
        If valeur IsNot Nothing Then Exec("INSERT INTO dbo.globalOpt (cle, valeur) VALUES (@p0, @p1)", cle, valeur)
    End Sub

    Private Function Magasin() As Integer
        Dim mag = NewFournMag(2, "Clôture " & Mags.Count)
        Exec("INSERT INTO dbo.Poste (idMag, isClosed) VALUES (@p0, @p1); INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1)", mag, False)
        Mags.Add(mag)
        Return mag
    End Function

    ''' <summary>A till day with one ticket; with an amount, the day's statistics (VAT 1 to 4: 1/10, 1/20, 1/50, 1/100 of it).</summary>
    Private Shared Sub Jour(mag As Integer, d As Date, Optional montant As Decimal = -1)
        Dim idCaisse = Exec("INSERT INTO dbo.Caisse (idMag, date) VALUES (@p0, @p1); SELECT CAST(SCOPE_IDENTITY() AS int)", mag, d)
        Exec("INSERT INTO dbo.Ticket (idCaisse, idVendeur, montant, heure) VALUES (@p0, 1, @p1, @p2)", idCaisse, Math.Max(montant, 0D), d)
        If montant >= 0 Then Exec("INSERT INTO dbo.StatMag (idMag, date, totVente, montantTVA1, montantTVA2, montantTVA3, montantTVA4) VALUES (@p0, @p1, @p2, @p2 / 10, @p2 / 20, @p2 / 50, @p2 / 100)", mag, d, montant)
    End Sub

    ''' <summary>A TotalPeriode row (3 year, 4 month, 5 day) already written, same VAT split.</summary>
    Private Shared Sub Cloture(mag As Integer, type As Byte, debut As Date, fin As Date, montant As Decimal)
        Exec("INSERT INTO dbo.TotalPeriode (typePeriode, dateOperation, dateDebut, dateFin, idMag, totalVenteTTC, montantTVA1, montantTVA2, montantTVA3, montantTVA4, montantTVA5) " &
             "VALUES (@p0, @p1, @p1, @p2, @p3, @p4, @p4 / 10, @p4 / 20, @p4 / 50, @p4 / 100, 0)", type, debut, fin, mag, montant)
    End Sub

    ''' <summary>The options ClotureMgr.Init reads; Init gives the new stores their running totals. The stores are selected.</summary>
    Private Sub Demarrer(debutExercice As Date, derniereCloture As Date)
        cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.DateDebutExerciceFiscal, debutExercice)
        cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.LastClotureDate, derniereCloture)
        ClotureMgr.Init()
        gMagSelector.Refresh()
        gMagSelector.SetSelection(Mags)
    End Sub

    Private Shared Function Lire(sql As String, ParamArray p() As Object) As List(Of String)
        Dim l As New List(Of String)
        Using cn As New SqlClient.SqlConnection(Cx), cmd As New SqlClient.SqlCommand(sql, cn)
            For i = 0 To p.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, p(i))
            Next
            cn.Open()
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    l.Add(String.Join(" ", Enumerable.Range(0, rd.FieldCount).Select(Function(i) If(TypeOf rd(i) Is Date, CDate(rd(i)).ToString("yyyy-MM-dd"), Convert.ToString(rd(i))))))
                End While
            End Using
        End Using
        Return l
    End Function

    ''' <summary>The store's TotalPeriode rows: type, start, end (running totals: none), total/VAT1/.../VAT5.</summary>
    Private Shared Function Totaux(mag As Integer) As List(Of String)
        Return Lire("SELECT typePeriode, CASE WHEN typePeriode > 0 THEN CONVERT(varchar(10), dateDebut, 120) + ' ' + CONVERT(varchar(10), dateFin, 120) ELSE '-' END, " &
                    "CONVERT(varchar(20), totalVenteTTC) + '/' + CONVERT(varchar(20), montantTVA1) + '/' + CONVERT(varchar(20), montantTVA2) + '/' + CONVERT(varchar(20), montantTVA3) + '/' + CONVERT(varchar(20), montantTVA4) + '/' + CONVERT(varchar(20), montantTVA5) " &
                    "FROM dbo.TotalPeriode WHERE idMag = @p0 ORDER BY typePeriode, dateDebut", mag)
    End Function

    Private Shared Function Journal(mag As Integer) As List(Of String)
        Return Lire("SELECT libelle, montant FROM dbo.logOperation WHERE idMag = @p0 AND type = @p1 ORDER BY id", mag, CInt(TypeOperation.ClotureFiscale))
    End Function

    ''' <summary>Opens the form as the menu does and runs action once it is shown. Message boxes get their default button (Yes, OK); their first line goes to Messages.</summary>
    Private Sub Ecran(frm As Form, action As Action(Of Form))
        Dim err As Exception = Nothing
        AddHandler frm.Shown, Sub()
                                  Try
                                      action(frm)
                                  Catch e As Exception
                                      err = e
                                  End Try
                                  frm.Close()
                              End Sub
        Using t As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.OfType(Of frmMessageBox).ToList()
                                       Messages.Add(f.Controls.OfType(Of Label).First.Text.Split({vbCrLf}, StringSplitOptions.None)(0))
                                       CType(f.AcceptButton, Button).PerformClick()
                                   Next
                               End Sub
            frm.ShowDialog()
        End Using
        frm.Dispose()
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Private Shared Function Ctl(Of T As Control)(frm As Form, nom As String) As T
        Return CType(frm.Controls.Find(nom, True)(0), T)
    End Function

    Private Shared Sub Choisir(frm As Form, nom As String)
        Ctl(Of RadioButton)(frm, nom).Checked = True
    End Sub

    Private Shared Sub Clic(frm As Form, nom As String)
        Ctl(Of Button)(frm, nom).PerformClick()
    End Sub

    ''' <summary>The grid's rows, visible cells separated by |, the stores named A, B... in creation order.</summary>
    Private Function Lignes(frm As Form, Optional grille As String = "fgResult") As List(Of String)
        Dim g = Ctl(Of C1FlexGrid)(frm, grille), l As New List(Of String)
        For r = g.Rows.Fixed To g.Rows.Count - 1
            Dim rr = r, s = String.Join("|", Enumerable.Range(0, g.Cols.Count).Where(Function(c) g.Cols(c).Visible).Select(Function(c) Convert.ToString(g(rr, c))))
            For Each m In Mags
                s = s.Replace(gMagSelector.ElemName(m), ChrW(65 + Mags.IndexOf(m)))
            Next
            l.Add(s)
        Next
        Return l
    End Function

    ''' <summary>The selection column (ticks).</summary>
    Private Function Coches(frm As Form) As String
        Return String.Join(" ", Lignes(frm).Select(Function(l) l.Split("|"c)(0)))
    End Function

    ''' <summary>Ticks or unticks data row r's box as the space bar does.</summary>
    Private Shared Sub Cocher(frm As Form, r As Integer)
        Dim g = Ctl(Of C1FlexGrid)(frm, "fgResult")
        g.Select(g.Rows.Fixed + r, 0)
        g.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Space)})
    End Sub

    ''' <summary>
    ''' Days of the current year, grouped by store: B's day is not in the statistics yet, so it cannot be
    ''' closed; ticking A's second day ticks the first. A's month already had a row: each day closed adds to it.
    ''' </summary>
    <Fact>
    Public Sub ClotureJours()
        Dim a = Magasin(), b = Magasin()
        Jour(a, Ex.AddDays(1), 100D)
        Jour(a, Ex.AddDays(2), 50D)
        Jour(b, Ex.AddDays(1))
        Cloture(a, 4, Ex, New Date(2019, 1, 31), 0D)
        Demarrer(Ex, Debut2018)
        Dim vu As New List(Of String)
        Ecran(New frmClotureFiscale, Sub(f)
                                         Choisir(f, "rbJour")
                                         Clic(f, "btSearch")
                                         vu.AddRange(Lignes(f))
                                         Cocher(f, 4)
                                         Cocher(f, 2)
                                         vu.Add(Coches(f))
                                         Assert.False(Ctl(Of Label)(f, "lblWarning2018").Visible)
                                         Clic(f, "btCloture")
                                         vu.AddRange(Lignes(f))
                                         Ctl(Of CheckBox)(f, "chkHideClosed").Checked = True
                                         Clic(f, "btSearch")
                                         vu.AddRange(Lignes(f))
                                     End Sub)
        Assert.Equal({"|A||True|False", "False|A|02/01/2019|True|False", "False|A|03/01/2019|True|False", "|B||False|False", "False|B|02/01/2019|False|False",
                      " True True  False",
                      "|A||True|True", "False|A|02/01/2019|True|True", "False|A|03/01/2019|True|True", "|B||False|False", "False|B|02/01/2019|False|False",
                      "|B||False|False", "False|B|02/01/2019|False|False"}, vu)
        Assert.Equal({"Attention, la clôture fiscale est définitive."}, Messages)
        Assert.Equal({"0 - 150.00/15.00/7.50/3.00/1.50/0.00", "1 2019-01-01 2019-12-31 150.00/15.00/7.50/3.00/1.50/0.00", "2 2018-01-01 2018-12-31 0.00/0.00/0.00/0.00/0.00/0.00",
                      "4 2019-01-01 2019-01-31 150.00/15.00/7.50/3.00/1.50/0.00", "5 2019-01-02 2019-01-02 100.00/10.00/5.00/2.00/1.00/0.00", "5 2019-01-03 2019-01-03 50.00/5.00/2.50/1.00/0.50/0.00"}, Totaux(a))
        Assert.Equal({"Clôture fiscale jour (02/01/2019) 100,00", "Modification clôture fiscale mois (janv./2019) 100,00",
                      "Clôture fiscale jour (03/01/2019) 50,00", "Modification clôture fiscale mois (janv./2019) 150,00"}, Journal(a))
        Assert.Equal(3, Totaux(b).Count)
    End Sub
    ''' <summary>
    ''' Months of the previous year, grouped by date: March's days are in the statistics (the 5th already
    ''' closed), April has a day that is not, so April cannot be closed. Ticking March's node ticks its row;
    ''' the month closing closes the 6th too: the month row sums both days, the running totals get the 6th.
    ''' </summary>
    <Fact>
    Public Sub ClotureMois()
        Dim a = Magasin()
        Jour(a, New Date(2018, 3, 5), 100D)
        Jour(a, New Date(2018, 3, 6), 50D)
        Jour(a, New Date(2018, 4, 2))
        Cloture(a, 5, New Date(2018, 3, 5), New Date(2018, 3, 5), 100D)
        Demarrer(Ex, Debut2018)
        Dim vu As New List(Of String)
        Ecran(New frmClotureFiscale, Sub(f)
                                         Choisir(f, "rbPrecedent")
                                         Ctl(Of ComboBox)(f, "cbGroupement").SelectedIndex = 1
                                         Clic(f, "btSearch")
                                         vu.AddRange(Lignes(f))
                                         Cocher(f, 2)
                                         Cocher(f, 0)
                                         vu.Add(Coches(f))
                                         Clic(f, "btCloture")
                                         vu.AddRange(Lignes(f))
                                     End Sub)
        Assert.Equal({"|mars 2018||True|False", "False|mars 2018|A|True|False", "|avr. 2018||False|False", "False|avr. 2018|A|False|False",
                      "True True  False",
                      "|mars 2018||True|True", "False|mars 2018|A|True|True", "|avr. 2018||False|False", "False|avr. 2018|A|False|False"}, vu)
        Assert.Equal({"0 - 50.00/5.00/2.50/1.00/0.50/0.00", "1 2019-01-01 2019-12-31 0.00/0.00/0.00/0.00/0.00/0.00", "2 2018-01-01 2018-12-31 50.00/5.00/2.50/1.00/0.50/0.00",
                      "4 2018-03-01 2018-03-31 150.00/15.00/7.50/3.00/1.50/0.00", "5 2018-03-05 2018-03-05 100.00/10.00/5.00/2.00/1.00/0.00", "5 2018-03-06 2018-03-06 50.00/5.00/2.50/1.00/0.50/0.00"}, Totaux(a))
        Assert.Equal({"Clôture fiscale mois 03/2018 (inclus 1 jours) 150,00"}, Journal(a))
    End Sub

    ''' <summary>
    ''' The previous year: A's months with tickets are closed, B's June is not, so B cannot be closed. The
    ''' current year cannot be closed during the year. The last closing date is set once every store is.
    ''' </summary>
    <Fact>
    Public Sub ClotureExercice()
        Dim a = Magasin(), b = Magasin()
        Jour(a, New Date(2018, 3, 5))
        Jour(a, New Date(2018, 5, 7))
        Jour(b, New Date(2018, 6, 4))
        Cloture(a, 4, New Date(2018, 3, 1), New Date(2018, 3, 31), 100D)
        Cloture(a, 4, New Date(2018, 5, 1), New Date(2018, 5, 31), 50D)
        Demarrer(Ex, Debut2018)
        Dim vu As New List(Of String)
        Ecran(New frmClotureFiscale, Sub(f)
                                         Choisir(f, "rbAnnee")
                                         Clic(f, "btSearch")
                                         vu.Add(Lignes(f).Count & " " & Ctl(Of Label)(f, "lblExerciceInfo").Text)
                                         Choisir(f, "rbPrecedent")
                                         Clic(f, "btSearch")
                                         vu.AddRange(Lignes(f))
                                         Cocher(f, 3)
                                         Cocher(f, 0)
                                         vu.Add(Coches(f))
                                         Clic(f, "btCloture")
                                         vu.Add(Coches(f) & " " & Exec("SELECT valeur FROM dbo.globalOpt WHERE cle = 'LastClotureDate'"))
                                         Cloture(b, 4, New Date(2018, 6, 1), New Date(2018, 6, 30), 0D)
                                         Clic(f, "btSearch")
                                         Cocher(f, 3)
                                         Clic(f, "btCloture")
                                         vu.AddRange(Lignes(f))
                                     End Sub)
        Dim periode = "Du 01/01/2018 au 31/12/2018"
        Assert.Equal({"0 Du 01/01/2019 au " & Today.ToString("dd/MM/yyyy"),
                      "|A||True|False", "False|A|" & periode & "|True|False", "|B||False|False", "False|B|" & periode & "|False|False",
                      "True True  False", " False  False 2018-01-01",
                      "|A||True|True", "False|A|" & periode & "|True|True", "|B||True|True", "False|B|" & periode & "|True|True"}, vu)
        Assert.Equal({"Vous ne pouvez pas clôturer l'exercice courant en cours d'exercice", "Attention, la clôture fiscale de l'exercice est définitive.",
                      "Il reste 1 magasins à clôturer pour l'exercice précédent.", "Attention, la clôture fiscale de l'exercice est définitive.",
                      "Tous les magasins de l'exercice précédent sont maintenant clôturés."}, Messages)
        Assert.Equal(Today.ToString("yyyy-MM-dd"), Exec("SELECT valeur FROM dbo.globalOpt WHERE cle = 'LastClotureDate'"))
        Assert.Equal("3 2018-01-01 2018-12-31 150.00/15.00/7.50/3.00/1.50/0.00", Totaux(a)(3))
        Assert.Equal("3 2018-01-01 2018-12-31 0.00/0.00/0.00/0.00/0.00/0.00", Totaux(b)(3))
        Assert.Equal({"Clôture fiscale exercice 01/01/2018 - 31/12/2018 150,00"}, Journal(a))
    End Sub

    ''' <summary>A previous fiscal year starting before ModuleClotureStartDate (2018-01-01): the warning the current year hid shows again and nothing can be closed.</summary>
    <Fact>
    Public Sub ClotureAvantModule()
        Dim a = Magasin()
        Jour(a, New Date(2017, 8, 1), 10D)
        Demarrer(New Date(2018, 7, 1), Debut2018)
        Ecran(New frmClotureFiscale, Sub(f)
                                         Assert.False(Ctl(Of Label)(f, "lblWarning2018").Visible)
                                         Choisir(f, "rbPrecedent")
                                         Choisir(f, "rbJour")
                                         Clic(f, "btSearch")
                                         Assert.Equal({"|A||True|False", "False|A|01/08/2017|True|False"}, Lignes(f))
                                         Assert.True(Ctl(Of Label)(f, "lblWarning2018").Visible)
                                         Assert.False(Ctl(Of Button)(f, "btCloture").Enabled)
                                     End Sub)
    End Sub

    ''' <summary>frmVisualisationFiscale: each store's running totals, and the day, month or year rows of the period.</summary>
    <Fact>
    Public Sub Visualisation()
        Dim a = Magasin(), b = Magasin()
        Demarrer(Ex, Debut2018)
        For Each t In {0, 1, 2}
            Exec("UPDATE dbo.TotalPeriode SET totalVenteTTC = @p2 WHERE idMag = @p0 AND typePeriode = @p1", a, t, {1000D, 300D, 700D}(t))
        Next
        Cloture(a, 5, New Date(2019, 1, 2), New Date(2019, 1, 2), 100D)
        Cloture(a, 5, New Date(2019, 2, 1), New Date(2019, 2, 1), 20D)
        Cloture(b, 5, New Date(2019, 1, 3), New Date(2019, 1, 3), 50D)
        Cloture(a, 4, New Date(2018, 3, 1), New Date(2018, 3, 31), 150D)
        Cloture(a, 3, Debut2018, New Date(2018, 12, 31), 900D)
        Dim vu As New List(Of String)
        Ecran(New frmVisualisationFiscale, Sub(f)
                                               Dim dates = Ctl(Of Control)(f, "ucPeriode").Controls.OfType(Of DateTimePicker).ToList()
                                               For Each p In {("rbJour", Ex, New Date(2019, 1, 31)), ("rbMois", Debut2018, New Date(2018, 12, 31)), ("rbAnnee", Debut2018, New Date(2018, 12, 31))}
                                                   Choisir(f, p.Item1)
                                                   dates(0).Value = p.Item2
                                                   dates(1).Value = p.Item3
                                                   Clic(f, "btSearch")
                                                   vu.AddRange(Lignes(f))
                                               Next
                                               vu.AddRange(Lignes(f, "fgExercice"))
                                           End Sub)
        Assert.Equal({"A|02/01/2019|100,00|10,00|5,00|2,00|1,00|0,00", "B|03/01/2019|50,00|5,00|2,50|1,00|0,50|0,00",
                      "A|03/2018|150,00|15,00|7,50|3,00|1,50|0,00", "A|2018|900,00|90,00|45,00|18,00|9,00|0,00",
                      "A|1000,00|300,00|700,00", "B|0,00|0,00|0,00"}, vu)
    End Sub
    ''' <summary>"Il reste n magasins à clôturer sur le mois précédent." of CheckPreviousCloture (n of all stores), 0 without it.</summary>
    Private Shared Function Reste() As Integer
        Dim m = Regex.Match(ClotureMgr.CheckPreviousCloture(), "Il reste (\d+) magasins")
        Return If(m.Success, CInt(m.Groups(1).Value), 0)
    End Function

    ''' <summary>
    ''' ClotureMgr's checks at the program's start, on a fiscal year begun last month (the stored start, a year
    ''' later than today, means the year before): Init gives the new store its running totals;
    ''' DetectPeriodeChange follows the first current-year row found, then nothing more changes; MustArchive
    ''' compares the last closing with the archive date; CheckPreviousCloture counts the stores whose checked
    ''' month has tickets but no month row, and reports a previous year left unclosed.
    ''' </summary>
    <Fact>
    Public Sub ControlesAuDemarrage()
        Dim a = Magasin()
        Dim debut = cTools.FirstDayOfMonth(Today.AddMonths(-1)), fin = debut.AddYears(1).AddDays(-1), z = " 0.00/0.00/0.00/0.00/0.00/0.00"
        Demarrer(debut.AddYears(1), Debut2018)
        Assert.Equal({debut, fin}, {ClotureMgr.DateDebutExercice, ClotureMgr.DateClotureExercice})
        Dim avant = Totaux(a)
        Assert.Equal({"0 -" & z, String.Format("1 {0:yyyy-MM-dd} {1:yyyy-MM-dd}", debut, fin) & z, String.Format("2 {0:yyyy-MM-dd} {1:yyyy-MM-dd}", debut.AddYears(-1), fin.AddYears(-1)) & z}, avant)
        Dim premiere = CDate(Exec("SELECT TOP (1) dateFin FROM dbo.TotalPeriode WHERE typePeriode = 1"))
        Assert.Equal(Today > premiere, ClotureMgr.DetectPeriodeChange())
        Assert.False(ClotureMgr.DetectPeriodeChange())
        Assert.Equal(avant, Totaux(a))

        Assert.False(ClotureMgr.MustArchive())
        Opt("LastClotureDate", Nothing)
        ClotureMgr.Init()
        Assert.Equal("2018-01-01", Exec("SELECT valeur FROM dbo.globalOpt WHERE cle = 'LastClotureDate'"))
        cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.LastClotureDate, debut.AddDays(1))
        Opt("ArchivedToDate", Nothing)
        ClotureMgr.Init()
        Assert.True(ClotureMgr.MustArchive())
        cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.ArchivedToDate, debut.AddDays(2))
        Assert.False(ClotureMgr.MustArchive())

        Dim mois = cTools.FirstDayOfMonth(Today.AddMonths(If(Today.Day >= 10, -1, -2))), n = Reste()
        Assert.DoesNotContain("L'année précédente", ClotureMgr.CheckPreviousCloture())
        Jour(a, mois.AddDays(1), 10D)
        Assert.Equal(n + 1, Reste())
        Cloture(a, 4, mois, cTools.LastDayOfMonth(mois), 10D)
        Assert.Equal(n, Reste())
        cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.LastClotureDate, debut.AddDays(-1))
        ClotureMgr.Init()
        Assert.EndsWith("L'année précédente n'a pas été clôturée", ClotureMgr.CheckPreviousCloture())
    End Sub
End Class
