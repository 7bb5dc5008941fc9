Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit
Imports Syvoza.Detail.dtStat
Imports Syvoza.slCommun.defs

''' <summary>Objectifs de vente : saisie, calcul, comparaison au C.A., par les écrans, sur les magasins, ventes et objectifs que chaque test insère.</summary>
Public Class ObjectifsTests

#Region "Outils"
    ''' <summary>Un magasin du poste 1.</summary>
    Private Shared Function NewMag(nom As String) As Integer
        Dim id = NewFournMag(2, nom)
        Exec("INSERT INTO dbo.magView (idMag, idPoste) VALUES (@p0, 1)", id)
        Return id
    End Function

    ''' <summary>Le C.A. (StatMag.totVente) de chaque jour de debut à fin que ca(jour) rend non nul.</summary>
    Private Shared Sub Ventes(mag As Integer, debut As Date, fin As Date, ca As Func(Of Date, Decimal))
        Dim d = debut
        While d <= fin
            ' Both bounds are inclusive. A day for which ca returns 0 gets no StatMag row at all,
            ' so the day counts asserted by the tests only cover the non-zero days.
            If ca(d) <> 0 Then Exec("INSERT INTO dbo.StatMag (idMag, date, totVente) VALUES (@p0, @p1, @p2)", mag, d, ca(d))
            d = d.AddDays(1)
        End While
    End Sub

    ''' <summary>Semaine type : 100 du lundi au vendredi, 300 le samedi, rien le dimanche.</summary>
    Private Shared Function Semaine(d As Date) As Decimal
        ' Over March 2025, which starts on a Saturday (21 weekdays, 5 Saturdays, 5 Sundays), this
        ' gives 21 × 100 + 5 × 300 = 3600.
        Return If(d.DayOfWeek = DayOfWeek.Sunday, 0D, If(d.DayOfWeek = DayOfWeek.Saturday, 300D, 100D))
    End Function

    ''' <summary>
    ''' Inserts one stored objective for a store and day, which the screens then read as an existing
    ''' objective.
    ''' </summary>
    Private Shared Sub Objectif(mag As Integer, d As Date, montant As Decimal)
        Exec("INSERT INTO dbo.Objectif (idMag, date, montant) VALUES (@p0, @p1, @p2)", mag, d, montant)
    End Sub

    ''' <summary>Objectifs enregistrés du magasin pour mars 2026, par jour.</summary>
    Private Shared Function ObjMars(mag As Integer) As Dictionary(Of Integer, Decimal)
        ' Each of the 31 days of March 2026 is queried separately. A day with no row (Exec gives
        ' Nothing) is left out, so the keys are day numbers and Count is the number of days
        ' holding an objective.
        Dim r As New Dictionary(Of Integer, Decimal)
        For j = 1 To 31
            Dim v = Exec("SELECT montant FROM dbo.Objectif WHERE idMag = @p0 AND date = @p1", mag, New Date(2026, 3, j))
            If v IsNot Nothing Then r(j) = CDec(v)
        Next
        Return r
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Control, nom As String) As T
        ' Searches all nested children and takes the first match. A missing name fails on the
        ' empty array, and a wrong type fails the cast.
        Return DirectCast(f.Controls.Find(nom, True)(0), T)
    End Function

    Private Shared Function Grille(f As Form, Optional nom As String = "fgResult") As C1FlexGrid
        ' Defaults to fgResult; the calculation screens pass fgRepart for their weight grid.
        Return Ctl(Of C1FlexGrid)(f, nom)
    End Function

    Private Shared Function Valeurs(r As Row, ParamArray cols() As Integer) As Decimal()
        ' Converts each listed column of the row to Decimal, in the order given, so one Assert can
        ' compare them with a Decimal array.
        Return cols.Select(Function(c) CDec(r(c))).ToArray()
    End Function

    Private Shared Sub Clic(f As Form, nom As String)
        ' Click handlers run synchronously, so if the handler opens a modal dialog this call
        ' returns only after that dialog is closed.
        Ctl(Of Button)(f, nom).PerformClick()
    End Sub

    ''' <summary>Ligne de la grille dont la colonne col vaut v.</summary>
    Private Shared Function Ligne(g As C1FlexGrid, v As Object, Optional col As Integer = 0) As Row
        ' The search starts at the first non-fixed row, so header cells are never matched.
        ' Depending on the screen, v is a store id, a month or day number, or a date.
        Return g.Rows(g.FindRow(v, g.Rows.Fixed, col, False))
    End Function

    ''' <summary>Le double-clic sur une ligne : ZoomGrid de l'écran.</summary>
    Private Shared Sub Zoom(f As Form, r As Row)
        ' ZoomGrid is non-public, so it is reached by reflection with the row as its only
        ' argument. When it opens a dialog, Invoke returns only once that dialog closes, which is
        ' why the assertions after a Zoom see reloaded values.
        f.GetType().GetMethod("ZoomGrid", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {r})
    End Sub

    ''' <summary>
    ''' One step of Piloter: the form type to wait for, and the action to run on the form found.
    ''' </summary>
    Private Class Etape
        Public Type As Type, Action As Action(Of Form)
    End Class

    Private Shared Function Sur(Of T As Form)(a As Action(Of T)) As Etape
        ' Wraps the typed action so that steps for different form types fit in one array. The cast
        ' holds because Piloter only passes forms that satisfy Type.IsInstanceOfType.
        Return New Etape With {.Type = GetType(T), .Action = Sub(f) a(DirectCast(f, T))}
    End Function

    ''' <summary>
    ''' Ouvre l'écran ; chaque étape attend, dans l'ordre, une fenêtre affichée de son type qu'aucune
    ''' étape n'a prise et agit sur elle (une étape qui ouvre un dialogue attend dans celui-ci).
    ''' Une erreur ferme tout et ressort ici.
    ''' </summary>
    Private Shared Sub Piloter(ouvrir As Action, ParamArray etapes() As Etape)
        ' n counts the steps already started, and prises holds the forms already given to a step
        ' so that an older visible form of the same type is not reused. erreur keeps the first
        ' failure, and limite bounds the whole run to 60 seconds.
        Dim n = 0, prises As New HashSet(Of Form), erreur As Exception = Nothing, limite = Now.AddSeconds(60)
        Dim echec = Sub(ex As Exception)
                        erreur = If(erreur, ex)
                        ' Only the first error is kept. Closing every open form, newest first,
                        ' unwinds the nested ShowDialog calls so that ouvrir returns and the error
                        ' can be rethrown.
                        For Each o In Application.OpenForms.Cast(Of Form).Reverse().ToList()
                            o.Close()
                        Next
                    End Sub
        ' A WinForms timer ticks on the UI thread and keeps ticking while ShowDialog runs its
        ' modal loop, which is how steps are driven from inside dialogs.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   If erreur IsNot Nothing Then Return
                                   ' The timeout goes through echec, so the waiting dialogs are
                                   ' closed instead of leaving the test hanging.
                                   If Now > limite Then echec(New TimeoutException("étape " & n & " jamais atteinte"))
                                   If n >= etapes.Length OrElse erreur IsNot Nothing Then Return
                                   Dim e = etapes(n)
                                   ' LastOrDefault takes the most recently opened matching form.
                                   ' After a zoom this is the nested frmSaisieObj, not the one
                                   ' below it, which is already in prises.
                                   Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso e.Type.IsInstanceOfType(x) AndAlso Not prises.Contains(x))
                                   If f Is Nothing Then Return
                                   prises.Add(f)
                                   ' n is incremented before the action runs, so later ticks look
                                   ' for the next step's form.
                                   n += 1
                                   ' The action is posted rather than run inside the tick, so the
                                   ' tick returns first. When the action opens a dialog, that
                                   ' dialog's message loop delivers later ticks, which hand the
                                   ' dialog to the next step.
                                   f.BeginInvoke(Sub()
                                                     Try
                                                         e.Action(f)
                                                     Catch ex As Exception
                                                         echec(ex)
                                                     End Try
                                                 End Sub)
                               End Sub
            t.Start()
            ' ouvrir shows the first dialog and blocks until all forms are closed, either by the
            ' steps or by echec. The timer is disposed only after that.
            ouvrir()
        End Using
        ' Rethrows the first error on the test's own call path, keeping the original as the inner
        ' exception.
        If erreur IsNot Nothing Then Throw New Exception(erreur.Message, erreur)
        ' Fails the test if ouvrir returned before every step found its form.
        Assert.Equal(etapes.Length, n)
    End Sub

    ''' <summary>Ferme la boîte de message affichée, dont le texte contient debut.</summary>
    Private Shared Function Message(debut As String) As Etape
        Return Sur(Of Form)(Sub(f)
                                ' Looks for the text among the Text values of the form's direct
                                ' controls, joined by spaces. Because the type is Form, the step
                                ' takes the newest visible form not yet taken.
                                Assert.Contains(debut, String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                f.Close()
                            End Sub)
    End Function

    Private Shared Sub Choisir(ParamArray mags() As Integer)
        ' Called after the test has inserted its stores; Refresh runs before SetSelection.
        gMagSelector.Refresh()
        gMagSelector.SetSelection(mags)
    End Sub
#End Region

    ''' <summary>frmSaisieObj : C.A. des deux années précédentes et objectifs par magasin (année, mois), puis magasin → mois → jours, saisie d'objectifs du jour enregistrée par btOK.</summary>
    <Fact>
    Public Sub SaisieObj_MagasinMoisJours()
        ' Store A has 100 in March 2024 (one day) and 200 + 50 in March 2025 (two days), plus the
        ' 500 objective on 2 March 2026. June 2025 adds 30, giving 280 over three days for the
        ' year.
        Dim a = NewMag("Obj A"), b = NewMag("Obj B")
        Ventes(a, New Date(2024, 3, 4), New Date(2024, 3, 4), Function(d) 100D)
        Ventes(a, New Date(2025, 3, 3), New Date(2025, 3, 4), Function(d) If(d.Day = 3, 200D, 50D))
        Ventes(a, New Date(2025, 6, 2), New Date(2025, 6, 2), Function(d) 30D)
        Ventes(b, New Date(2025, 3, 10), New Date(2025, 3, 10), Function(d) 70D)
        ' This comment shows up on day 3 of the day level, in column 9, with column 8 set.
        Exec("INSERT INTO dbo.Caisse (idMag, date, commentaire) VALUES (@p0, @p1, 'Grève')", a, New Date(2025, 3, 3))
        Objectif(a, New Date(2026, 3, 2), 500D)
        Choisir(a, b)
        ' Column indexes in fgResult, shared by the store, month and day levels of frmSaisieObj.
        Const CA1 = 3, NbJour1 = 6, CA2 = 7, NbJour2 = 10, Obj = 11, NbJour = 12
        ' Three nested levels: the store grid, then the month grid opened by zooming store A, then
        ' the day grid opened by zooming March. Each Zoom call returns only when the level above
        ' it closes.
        Piloter(Sub() Call New frmSaisieObj().ShowDialog(),
            Sur(Of frmSaisieObj)(Sub(f)
                                     Dim g = Grille(f)
                                     Ctl(Of RadioButton)(f, "rbMois").Checked = True
                                     Ctl(Of C1.Win.C1Input.C1DateEdit)(f, "dtpMois").Value = New Date(2026, 3, 1)
                                     Clic(f, "btSearch")
                                     Dim r = Ligne(g, a)
                                     Assert.Equal({100D, 250D, 2D, 500D, 1D}, {r(CA1), r(CA2), r(NbJour2), r(Obj), r(NbJour)}.Select(Function(x) CDec(x)))
                                     Assert.Equal(70D, CDec(Ligne(g, b)(CA2)))
                                     ' The column header names the month one year before the
                                     ' selected March 2026.
                                     Assert.Equal("C.A. mars 2025", CStr(g(0, CA2)))
                                     Ctl(Of RadioButton)(f, "rbAnnee").Checked = True
                                     Ctl(Of DateTimePicker)(f, "dtpAnnee").Value = New Date(2026, 1, 1)
                                     Clic(f, "btSearch")
                                     r = Ligne(g, a)
                                     ' In the year view, CA1 is 2024 (100 on one day) and CA2 is
                                     ' 2025 (200 + 50 + 30 = 280 on three days).
                                     Assert.Equal({100D, 1D, 280D, 3D, 500D}, {r(CA1), r(NbJour1), r(CA2), r(NbJour2), r(Obj)}.Select(Function(x) CDec(x)))
                                     Zoom(f, r)
                                     ' Revenu avec OK : l'objectif du magasin est relu.
                                     Assert.Equal(573.45D, CDec(Ligne(g, a)(Obj)))
                                     ' NbJour counts the days with an objective: 1 before (day 2),
                                     ' 2 after days 2 and 3 are saved.
                                     Assert.Equal(2D, CDec(Ligne(g, a)(NbJour)))
                                     f.Close()
                                 End Sub),
            Sur(Of frmSaisieObj)(Sub(f)
                                     ' Month-level rows are keyed by month number. March repeats
                                     ' the store row: 250 over 2 days and an objective of 500.
                                     Dim g = Grille(f), mars = Ligne(g, 3)
                                     Assert.Equal({250D, 2D, 500D}, {mars(CA2), mars(NbJour2), mars(Obj)}.Select(Function(x) CDec(x)))
                                     Assert.Equal(30D, CDec(Ligne(g, 6)(CA2)))
                                     ' Zooming March opens the day level. After its btOK, the
                                     ' March row shows 450 + 123.45 = 573.45, which replaces the
                                     ' stored 500.
                                     Zoom(f, mars)
                                     Assert.Equal(573.45D, CDec(Ligne(g, 3)(Obj)))
                                     f.Close()
                                 End Sub),
            Sur(Of frmSaisieObj)(Sub(f)
                                     Dim g = Grille(f)
                                     Assert.True(Ctl(Of Button)(f, "btOK").Visible)
                                     Dim j3 = Ligne(g, 3)
                                     Assert.Equal(200D, CDec(j3(CA2)))
                                     ' Column 9 holds the Caisse comment of the same day in 2025,
                                     ' and column 8 is set on that row.
                                     Assert.Equal("Grève", CStr(j3(9)))
                                     Assert.True(CBool(j3(8)))
                                     Assert.Equal(500D, CDec(Ligne(g, 2)(Obj)))
                                     ' At the day level, the NbJour column holds the weekday of
                                     ' the 2026 date; 2 March 2026 is a Monday.
                                     Assert.Equal("lun.", CStr(Ligne(g, 2)(NbJour)))
                                     ' The cells are set as Double, and ObjMars reads them back as
                                     ' Decimal values 450 and 123.45.
                                     Ligne(g, 2)(Obj) = 450.0
                                     j3(Obj) = 123.45
                                     Clic(f, "btOK")
                                 End Sub))
        ' Only days 2 and 3 hold rows. Day 2's 450 replaced the 500 instead of adding a second
        ' row.
        Dim o = ObjMars(a)
        Assert.Equal(2, o.Count)
        Assert.Equal(450D, o(2))
        Assert.Equal(123.45D, o(3))
    End Sub
    ''' <summary>
    ''' frmCalculObj par btCalcul de frmSaisieObj (un mois, un magasin) : un montant réparti sur les jours
    ''' par les poids des jours de la semaine (la ligne modifiable, copiée du mois de référence), écrit jour
    ''' par jour, le reste de l'arrondi sur le dernier jour. Sans magasin coché, le calcul est refusé.
    ''' </summary>
    <Fact>
    Public Sub CalculObj_MontantParPoidsDuMois()
        Dim c = NewMag("Obj C")
        ' March 2025 totals 3600 (see Semaine), which is the amount offered first by the
        ' calculation.
        Ventes(c, New Date(2025, 3, 1), New Date(2025, 3, 31), AddressOf Semaine)
        ' Deux dimanches de juin à 200 : les poids de l'année diffèrent de ceux de mars.
        Ventes(c, New Date(2025, 6, 1), New Date(2025, 6, 8), Function(d) If(d.DayOfWeek = DayOfWeek.Sunday, 200D, 0D))
        Choisir(c)
        Piloter(Sub() Call New frmSaisieObj().ShowDialog(),
            Sur(Of frmSaisieObj)(Sub(f)
                                     Ctl(Of RadioButton)(f, "rbMois").Checked = True
                                     Ctl(Of C1.Win.C1Input.C1DateEdit)(f, "dtpMois").Value = New Date(2026, 3, 1)
                                     Clic(f, "btSearch")
                                     ' Clicked before any row is ticked. The Message step closes
                                     ' the resulting message box, and Clic returns after that.
                                     Clic(f, "btCalcul")
                                     Dim r = Ligne(Grille(f), c)
                                     Assert.Equal(3600D, CDec(r(7)))
                                     r(1) = True
                                     ' With the row ticked, btCalcul opens frmCalculObj, which the
                                     ' third step handles; the asserts below run after it closes.
                                     Clic(f, "btCalcul")
                                     Assert.Equal(1000D, CDec(r(11)))
                                     ' 26 days carry a non-zero objective: the 31 days of March
                                     ' 2026 minus its 5 Sundays, whose weight is 0.
                                     Assert.Equal(26D, CDec(r(12)))
                                     f.Close()
                                 End Sub),
            Message("Vous devez sélectionner au moins un magasin"),
            Sur(Of frmCalculObj)(Sub(f)
                                     Dim g = Grille(f, "fgRepart")
                                     ' Reads the seven weight cells of a fgRepart row, from column
                                     ' 1 to column 7.
                                     Dim poids = Function(l As Integer) Enumerable.Range(1, 7).Select(Function(j) CDbl(g(l, j))).ToArray()
                                     ' Colonnes du dimanche au samedi : ligne 1 l'année 2025, ligne 2 mars 2025.
                                     Assert.Equal({2.0, 1, 1, 1, 1, 1, 3}, poids(1))
                                     ' For March 2025 the Sunday weight is 0, since that month has
                                     ' no Sunday sales; for the whole year, the June Sundays make
                                     ' it 2.
                                     Assert.Equal({0.0, 1, 1, 1, 1, 1, 3}, poids(2))
                                     ' The amount starts at the store's March 2025 C.A., 3600.
                                     Assert.Equal(3600D, CDec(Ctl(Of C1.Win.C1Input.C1NumericEdit)(f, "tbMontant").Value))
                                     ' btReportMonth copies the March 2025 weights into row 3, the
                                     ' row used for the split.
                                     Clic(f, "btReportMonth")
                                     Assert.Equal(poids(2), poids(3))
                                     Ctl(Of Control)(f, "tbMontant").Text = "1000"
                                     Clic(f, "btOK")
                                 End Sub))
        Dim o = ObjMars(c)
        ' All 31 days are written, the Sundays with 0.
        Assert.Equal(31, o.Count)
        Assert.Equal(1000D, o.Values.Sum())
        ' Poids 34 sur mars 2026 : 1000 / 34 par jour ouvré, trois fois plus le samedi, rien le dimanche.
        Assert.Equal({0D, 29.41D, 88.24D}, {o(1), o(2), o(7)})
        ' 1000 − 617.61 − 352.96 = 29.43. Day 31, a Tuesday, takes the rounding remainder instead
        ' of 29.41.
        Assert.Equal(1000D - 21 * 29.41D - 4 * 88.24D, o(31))
        Assert.Equal(29.43D, o(31))
    End Sub
    ''' <summary>
    ''' frmCalculObj pour deux magasins cochés : l'évolution de 10 % sur mars 2024 (N-2) répartie par les
    ''' poids de chaque magasin (chkKeepCoef, C.A. 2025 par jour de la semaine) ; le magasin sans C.A.
    ''' reçoit le montant et les poids saisis dans frmCalculObjCoef.
    ''' </summary>
    <Fact>
    Public Sub CalculObj_EvolutionParMagasinEtCoef()
        Dim d = NewMag("Obj D"), e = NewMag("Obj E")
        Ventes(d, New Date(2025, 3, 1), New Date(2025, 3, 31), Function(x) If(x.DayOfWeek = DayOfWeek.Monday, 200D, If(x.DayOfWeek = DayOfWeek.Sunday, 0D, 100D)))
        ' March 2024 for D has 26 non-Sunday days at 50, totalling 1300, the N-2 base of the 10 %
        ' evolution.
        Ventes(d, New Date(2024, 3, 1), New Date(2024, 3, 31), Function(x) If(x.DayOfWeek = DayOfWeek.Sunday, 0D, 50D))
        Choisir(d, e)
        Piloter(Sub() Call New frmSaisieObj().ShowDialog(),
            Sur(Of frmSaisieObj)(Sub(f)
                                     Ctl(Of RadioButton)(f, "rbMois").Checked = True
                                     Ctl(Of C1.Win.C1Input.C1DateEdit)(f, "dtpMois").Value = New Date(2026, 3, 1)
                                     Clic(f, "btSearch")
                                     Dim g = Grille(f)
                                     ' Column 1 is the tick box that selects rows for btCalcul.
                                     Ligne(g, d)(1) = True
                                     Ligne(g, e)(1) = True
                                     Clic(f, "btCalcul")
                                     ' D gets 1300 × 1.1 = 1430 over its 26 non-Sunday days, and E
                                     ' gets the 620 typed in frmCalculObjCoef.
                                     Assert.Equal({1430D, 26D}, {CDec(Ligne(g, d)(11)), CDec(Ligne(g, d)(12))})
                                     Assert.Equal(620D, CDec(Ligne(g, e)(11)))
                                     f.Close()
                                 End Sub),
            Sur(Of frmCalculObj)(Sub(f)
                                     ' With two stores ticked, tbMontant is hidden, and the
                                     ' amounts come from the evolution.
                                     Assert.False(Ctl(Of Control)(f, "tbMontant").Visible)
                                     Ctl(Of CheckBox)(f, "chkKeepCoef").Checked = True
                                     Ctl(Of RadioButton)(f, "rbN2").Checked = True
                                     ' "0,1" is 10 %, typed with a comma as the decimal separator.
                                     Ctl(Of Control)(f, "tbPourcent").Text = "0,1"
                                     Clic(f, "btOK")
                                 End Sub),
            Sur(Of frmCalculObjCoef)(Sub(f)
                                         ' frmCalculObjCoef is shown for E, which has no C.A., and
                                         ' its title names that store.
                                         Assert.Contains("Obj E", Ctl(Of Label)(f, "lblTitle").Text)
                                         Dim g = Grille(f, "fgRepart")
                                         For j = 1 To 7
                                             ' Column 1 is Sunday, so Sunday gets weight 0 and
                                             ' every other day gets 1.
                                             g(1, j) = If(j = 1, 0, 1)
                                         Next
                                         Ctl(Of Control)(f, "tbMontant").Text = "620"
                                         Clic(f, "btOK")
                                     End Sub))
        ' D : 1300 x 1,1 ; poids 2025 par jour de vente : lundi 200 / 100 = 2, mardi à samedi 1 ; 31 sur mars 2026.
        Dim o = ObjMars(d)
        Assert.Equal(1430D, o.Values.Sum())
        ' Day 2 is a Monday at 2 × 46.13. Day 31 takes 1430 − 5 × 92.26 − 20 × 46.13 = 46.10.
        Assert.Equal({0D, 92.26D, 46.13D, 46.13D, 46.1D}, {o(1), o(2), o(3), o(7), o(31)})
        o = ObjMars(e)
        Assert.Equal(620D, o.Values.Sum())
        ' 620 / 26 rounds to 23.85; day 31 takes 620 − 25 × 23.85 = 23.75.
        Assert.Equal({0D, 23.85D, 23.75D}, {o(1), o(2), o(31)})
    End Sub

    ''' <summary>frmCalculObj jour par jour (ChangeObjectifParJour), ouvert du mois coché d'un magasin : chaque jour de mars 2026 reçoit le C.A. du même jour de la semaine de 2025 plus 10 %.</summary>
    <Fact>
    Public Sub CalculObj_JourParJour()
        Dim c = NewMag("Obj J")
        ' Sales run to 1 April 2025 so that 31 March 2026, a Tuesday, has a same-weekday day to
        ' copy.
        Ventes(c, New Date(2025, 3, 1), New Date(2025, 4, 1), AddressOf Semaine)
        ' This ShowDialog overload opens directly on one store and year, with one row per month
        ' and no store selection.
        Piloter(Sub() Call New frmSaisieObj().ShowDialog(c, "Obj J", 2026),
            Sur(Of frmSaisieObj)(Sub(f)
                                     Dim g = Grille(f)
                                     ' Row 3 is March, and column 7 holds its 2025 C.A., 3600.
                                     Assert.Equal(3600D, CDec(Ligne(g, 3)(7)))
                                     Ligne(g, 3)(1) = True
                                     Clic(f, "btCalcul")
                                     ' 3740 = 22 weekdays × 110 + 4 Saturdays × 330, with the
                                     ' Sundays at 0.
                                     Assert.Equal(3740D, CDec(Ligne(g, 3)(11)))
                                     f.Close()
                                 End Sub),
            Sur(Of frmCalculObj)(Sub(f)
                                     ' chkRepartJourMois switches to the day-by-day copy, and
                                     ' rbPourcent is already checked when the form opens.
                                     Ctl(Of CheckBox)(f, "chkRepartJourMois").Checked = True
                                     Assert.True(Ctl(Of RadioButton)(f, "rbPourcent").Checked)
                                     Ctl(Of Control)(f, "tbPourcent").Text = "0,1"
                                     Clic(f, "btOK")
                                 End Sub))
        ' Le dimanche 1er mars 2026 reprend le dimanche 2 mars 2025, le mardi 31 le mardi 1er avril.
        Dim o = ObjMars(c)
        Assert.Equal(31, o.Count)
        ' Day 2, a Monday, gets 100 × 1.1 = 110; day 7, a Saturday, gets 300 × 1.1 = 330.
        Assert.Equal({0D, 110D, 330D, 110D}, {o(1), o(2), o(7), o(31)})
    End Sub

    ''' <summary>Sans historique, les poids sont égaux ; un montant nul est refusé et rien n'est écrit.</summary>
    <Fact>
    Public Sub CalculObj_SansHistoriqueNiMontant()
        Dim c = NewMag("Obj N")
        Piloter(Sub() Call New frmSaisieObj().ShowDialog(c, "Obj N", 2026),
            Sur(Of frmSaisieObj)(Sub(f)
                                     Ligne(Grille(f), 3)(1) = True
                                     Clic(f, "btCalcul")
                                     f.Close()
                                 End Sub),
            Sur(Of frmCalculObj)(Sub(f)
                                     Dim g = Grille(f, "fgRepart")
                                     For j = 1 To 7
                                         ' With no sales for the store, both weight rows hold 1
                                         ' for every weekday.
                                         Assert.Equal({1.0, 1.0}, {CDbl(g(1, j)), CDbl(g(2, j))})
                                     Next
                                     ' A zero amount makes btOK show the message that the next
                                     ' step closes.
                                     Ctl(Of Control)(f, "tbMontant").Text = "0"
                                     Clic(f, "btOK")
                                 End Sub),
            Message("Vous devez entrer un montant mensuel"))
        ' The refused calculation writes no objective.
        Assert.Empty(ObjMars(c))
    End Sub
    ''' <summary>
    ''' frmCompareObjCA : objectif, C.A., écart et rapport par magasin sur une année, un mois, une période
    ''' (ucSelectPeriode) ; le détail par mois puis par jour (frmCompareObjCADetail), avec le commentaire du
    ''' jour et les cumuls.
    ''' </summary>
    <Fact>
    Public Sub CompareObjCA_PeriodesEtDetail()
        Dim m = NewMag("Obj F")
        Objectif(m, New Date(2026, 3, 2), 1000D)
        Objectif(m, New Date(2026, 3, 3), 500D)
        Objectif(m, New Date(2026, 4, 1), 200D)
        ' Sales exist only on 2 March (1200), 5 March (100) and 1 April (300); every other day
        ' gives 0 and gets no row.
        Ventes(m, New Date(2026, 3, 2), New Date(2026, 4, 1), Function(d) If(d.Day = 2, 1200D, If(d.Day = 5, 100D, If(d.Month = 4, 300D, 0D))))
        Exec("INSERT INTO dbo.Caisse (idMag, date, commentaire) VALUES (@p0, @p1, 'Inventaire')", m, New Date(2026, 3, 5))
        Choisir(m)
        Piloter(Sub() Call New frmCompareObjCA().ShowDialog(),
            Sur(Of frmCompareObjCA)(Sub(f)
                                        Dim u = Ctl(Of ucSelectPeriode)(f, "ucSelectPeriode1"), g = Grille(f)
                                        ' Each period type is set on ucSelectPeriode and then
                                        ' searched. ANNEES starts on 1 January 2026, the others on
                                        ' 2 March, and all end on 3 March.
                                        For Each p In {TypePeriodeEnum.MOIS, TypePeriodeEnum.PERSO, TypePeriodeEnum.ANNEES}
                                            u.SetPeriode(p, If(p = TypePeriodeEnum.ANNEES, New Date(2026, 1, 1), New Date(2026, 3, 2)), New Date(2026, 3, 3))
                                            Clic(f, "btSearch")
                                            ' MOIS covers March: 1500 against 1300 on two days
                                            ' each, a gap of −200 and a ratio of 1300 / 1500 =
                                            ' 0.87. PERSO (2–3 March) only has the 1200 of the
                                            ' 2nd. The year adds April: 1700 against 1600, giving
                                            ' 0.94.
                                            Assert.Equal(If(p = TypePeriodeEnum.MOIS, {1500D, 2, 1300D, 2, -200D, 0.87D}, If(p = TypePeriodeEnum.PERSO, {1500D, 2, 1200D, 1, -300D, 0.8D},
                                                         {1700D, 3, 1600D, 3, -100D, 0.94D})), Valeurs(Ligne(g, m), 2, 3, 4, 5, 6, 7))
                                        Next
                                        ' The control's value is the last period set, the year.
                                        Assert.Equal("2026", u.valuePeriode)
                                        Zoom(f, Ligne(g, m))
                                        f.Close()
                                    End Sub),
            Sur(Of frmCompareObjCADetail)(Sub(f)
                                              Dim g = Grille(f), avril = Ligne(g, New Date(2026, 4, 1))
                                              Assert.Equal({1500D, 2, 1300D, 2, -200D, 0.87D}, Valeurs(Ligne(g, New Date(2026, 3, 1)), 2, 3, 4, 5, 8, 9))
                                              ' April alone: an objective of 200 against a C.A. of
                                              ' 300, a gap of +100 and a ratio of 300 / 200 = 1.5.
                                              Assert.Equal({200D, 1, 300D, 1, 100D, 1.5D}, Valeurs(avril, 2, 3, 4, 5, 8, 9))
                                              Ctl(Of CheckBox)(f, "chkCumul").Checked = True
                                              ' With chkCumul checked, the April row sums January
                                              ' to April, matching the year totals asserted above.
                                              Assert.Equal({1700D, 3, 1600D, 3, -100D, 0.94D}, Valeurs(avril, 2, 3, 4, 5, 8, 9))
                                              Assert.Equal("janvier->avril", CStr(avril(1)))
                                              Zoom(f, Ligne(g, New Date(2026, 3, 1)))
                                              f.Close()
                                          End Sub),
            Sur(Of frmCompareObjCADetail)(Sub(f)
                                              Dim g = Grille(f), j5 = Ligne(g, New Date(2026, 3, 5))
                                              ' There is one row per March day, plus one more row
                                              ' beyond the fixed rows.
                                              Assert.Equal(31, g.Rows.Count - g.Rows.Fixed - 1)
                                              Assert.Equal({1000D, 1200D, 200D, 1.2D}, Valeurs(Ligne(g, New Date(2026, 3, 2)), 2, 4, 8, 9))
                                              ' Day 5 has no objective, so the gap is +100 and the
                                              ' ratio shows 0.
                                              Assert.Equal({0D, 100D, 100D, 0D}, Valeurs(j5, 2, 4, 8, 9))
                                              ' On day 5, column 6 is set and column 7 holds the
                                              ' Caisse comment.
                                              Assert.Equal({True, "Inventaire"}, {j5(6), j5(7)})
                                              Ctl(Of CheckBox)(f, "chkCumul").Checked = True
                                              ' Cumulated up to day 5, the row equals the March
                                              ' totals, since all of March's objectives and sales
                                              ' fall on or before that day.
                                              Assert.Equal({1500D, 1300D, -200D, 0.87D}, Valeurs(j5, 2, 4, 8, 9))
                                              f.Close()
                                          End Sub))
    End Sub

    ''' <summary>frmGetPeriode comme le menu l'ouvre (le découpage choisi la fois d'avant, mois d'abord) : la période donnée est cochée ; Valider rend le choix, Annuler la période donnée.</summary>
    <Fact>
    Public Sub GetPeriode_Choix()
        ' periode carries the result from one dialog to the next, as the menu does.
        Dim periode = TypePeriodeEnum.tpMois
        For Each choix In {"rbJours", "rbAnnee"}
            Using f As New frmGetPeriode
                ' The first pass (rbJours) validates and the second (rbAnnee) cancels; donnee
                ' keeps the period passed in.
                Dim valider = choix = "rbJours", donnee = periode
                Piloter(Sub() If f.ShowDialog(periode) = DialogResult.OK Then periode = f.Result,
                    Sur(Of frmGetPeriode)(Sub(x)
                                              ' The first pass opens on tpMois, so rbMois is
                                              ' checked; the second opens on tpJours, the choice
                                              ' validated by the first pass.
                                              Assert.True(Ctl(Of RadioButton)(x, If(valider, "rbMois", "rbJours")).Checked)
                                              Ctl(Of RadioButton)(x, choix).Checked = True
                                              Clic(x, If(valider, "btValid", "btCancel"))
                                          End Sub))
                ' On cancel, Result is the period passed in, tpJours, not the checked rbAnnee.
                Assert.Equal(If(valider, TypePeriodeEnum.tpJours, donnee), f.Result)
            End Using
        Next
        ' The cancel left periode at the tpJours validated in the first pass.
        Assert.Equal(TypePeriodeEnum.tpJours, periode)
    End Sub
End Class
