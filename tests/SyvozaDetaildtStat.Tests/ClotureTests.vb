Imports System.Transactions
Imports Xunit
Imports Syvoza.Detail.dtStat
Imports Syvoza.Detail.dtStat.EStats

''' <summary>dcClotureDataContext as ClotureMgr and frmVisualisationFiscale use it.</summary>
Public Class ClotureTests
    ''' <summary>The numbering of slCommun.defs.TypePeriodeFiscale that TotalPeriode.typePeriode stores.</summary>
    Private Enum TypePeriodeFiscale
        ''' <summary>
        ''' These values must equal the bytes stored in TotalPeriode.typePeriode. Totaux keys its
        ''' dictionary on them, so in this test t(0) is Perpetuel, t(1) is AnnCourant and t(2) is
        ''' AnnPrecedent.
        ''' </summary>
        Perpetuel = 0
        AnnCourant = 1
        AnnPrecedent = 2
        Ann = 3
        Mois = 4
        Jour = 5
    End Enum

    ''' <summary>
    ''' Loads the store's Perpetuel, AnnCourant and AnnPrecedent rows, keyed by typePeriode.
    ''' ToDictionary throws if a type appears twice, so each store must hold at most one row of each
    ''' of these three types. Each call opens a new context, so it reads what was committed rather
    ''' than entities an earlier context still tracks.
    ''' </summary>
    Private Shared Function Totaux(mag As Integer) As Dictionary(Of Byte, TotalPeriode)
        Using db As New dcClotureDataContext(Cx)
            Return (From t In db.TotalPeriodes Where t.idMag = mag And
                    (t.typePeriode = 1 OrElse t.typePeriode = 2 OrElse t.typePeriode = 0) Select t).ToDictionary(Function(t) t.typePeriode)
        End Using
    End Function

    <Fact>
    Public Sub ClotureJour_ExerciceEtChangement()
        Dim mag = NewFournMag(2, "Mag clôture")
        ' The fiscal year is the current calendar year. theDate is 3 January, which falls inside
        ' it.
        Dim debutEx = New Date(Now.Year, 1, 1), finEx = New Date(Now.Year, 12, 31)
        Dim theDate = debutEx.AddDays(2)
        ' An open Poste row for the store is what makes it show up in the open-store query below.
        Exec("INSERT INTO dbo.Poste (idMag, isClosed) VALUES (@p0, @p1)", mag, False)
        Exec("INSERT INTO dbo.StatMag (idMag, date, totVente, montantTVA1, montantTVA2, montantTVA3, montantTVA4, montantTVA5) VALUES (@p0, @p1, 120, 20, 1, 2, 3, 4)", mag, theDate)

        ' ClotureMgr.DetectNewMag: open stores without a Perpetuel row get their three running totals.
        Using db As New dcClotureDataContext(Cx)
            Dim lstOpenedMag = (From m In db.Postes Where m.isClosed = False And m.idMag IsNot Nothing Select CInt(m.idMag)).Distinct.ToList
            Assert.Contains(mag, lstOpenedMag)
            Dim lstTotMag = (From m In db.TotalPeriodes Where m.typePeriode = TypePeriodeFiscale.Perpetuel).Select(Function(m) m.idMag).ToList
            Assert.DoesNotContain(mag, lstTotMag)
            ' Only the Perpetuel row is dated today. AnnPrecedent covers the same span shifted
            ' back one year. The totals are left unset, and the asserts below expect 0 for
            ' AnnPrecedent.
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Perpetuel, .dateOperation = Now, .dateDebut = Now.Date, .dateFin = Now.Date, .idMag = mag})
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.AnnCourant, .dateOperation = Now, .dateDebut = debutEx, .dateFin = finEx, .idMag = mag})
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.AnnPrecedent, .dateOperation = Now, .dateDebut = debutEx.AddYears(-1), .dateFin = finEx.AddYears(-1), .idMag = mag})
            db.SubmitChanges()
        End Using

        ' ClotureMgr.ClotureFiscaleJour: the day row and the running totals in one transaction.
        Using db As New dcClotureDataContext(Cx)
            ' First throws if the StatMag row inserted above is missing.
            Dim s = (From x In db.StatMags Where x.idmag = mag And x.date = theDate).First
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Jour, .dateOperation = Now, .dateDebut = theDate, .dateFin = theDate, .idMag = mag,
                                            .totalVenteTTC = s.totVente, .MontantTVA1 = s.montantTVA1, .MontantTVA2 = s.montantTVA2, .MontantTVA3 = s.montantTVA3, .MontantTVA4 = s.montantTVA4, .MontantTVA5 = s.montantTVA5})
            ' SubmitChanges inserts the Jour row and UpdateTotaux runs in the same scope. Both are
            ' kept only because Complete is called before the scope is disposed.
            Using ts As New TransactionScope
                db.UpdateTotaux(TypePeriodeFiscale.AnnCourant, mag, s.totVente, s.montantTVA1, s.montantTVA2, s.montantTVA3, s.montantTVA4, s.montantTVA5)
                db.SubmitChanges()
                ts.Complete()
            End Using
        End Using
        Dim t = Totaux(mag)
        ' UpdateTotaux with AnnCourant added 120 to both Perpetuel and AnnCourant, including 4 on
        ' MontantTVA5, while AnnPrecedent stayed at 0.
        Assert.Equal(120D, t(0).totalVenteTTC)
        Assert.Equal(120D, t(1).totalVenteTTC)
        Assert.Equal(4D, t(1).MontantTVA5)
        Assert.Equal(0D, t(2).totalVenteTTC)

        ' A transaction that does not complete leaves the totals as they were.
        Using db As New dcClotureDataContext(Cx)
            ' Disposing the scope without Complete rolls back the 10 added to AnnPrecedent, so it
            ' still reads 0.
            Using ts As New TransactionScope
                db.UpdateTotaux(TypePeriodeFiscale.AnnPrecedent, mag, 10D, 0D, 0D, 0D, 0D, 0D)
            End Using
        End Using
        Assert.Equal(0D, Totaux(mag)(2).totalVenteTTC)

        ' frmVisualisationFiscale: the day rows of the period.
        Using db As New dcClotureDataContext(Cx)
            Dim jours = (From x In db.TotalPeriodes Where x.idMag = mag And x.dateDebut >= debutEx And x.dateDebut <= finEx And x.typePeriode = CByte(TypePeriodeFiscale.Jour)
                         Order By x.idMag, x.dateDebut Select x).ToList()
            Assert.Equal(theDate, jours.Single().dateDebut)
            Assert.Equal(CByte(5), jours.Single().typePeriode)
        End Using

        ' ClotureMgr.DetectPeriodeChange: once the current year has ended, it becomes the previous one.
        Exec("UPDATE dbo.TotalPeriode SET dateDebut = @p1, dateFin = @p2 WHERE idMag = @p0 AND typePeriode = 1", mag, debutEx.AddYears(-1), finEx.AddYears(-1))
        Using db As New dcClotureDataContext(Cx)
            Dim dateCloture = (From m In db.TotalPeriodes Where m.typePeriode = TypePeriodeFiscale.AnnCourant And m.idMag = mag Select m.dateFin).First()
            Assert.True(Now.Date > dateCloture)
            ' As asserted next, the 120 and the dates of AnnCourant pass to AnnPrecedent,
            ' AnnCourant restarts at 0 over the current year, and Perpetuel keeps its 120.
            db.ChangeExerciceFiscal()
        End Using
        t = Totaux(mag)
        Assert.Equal(120D, t(2).totalVenteTTC)
        Assert.Equal(debutEx.AddYears(-1), t(2).dateDebut)
        Assert.Equal(0D, t(1).totalVenteTTC)
        Assert.Equal(debutEx, t(1).dateDebut)
        Assert.Equal(finEx, t(1).dateFin)
        Assert.Equal(120D, t(0).totalVenteTTC)
    End Sub
End Class
