' Handles fiscal closings (clôtures) of sales totals per store and reports which days, months and
' fiscal years can be closed. Init must run first: it computes the cached fiscal-year bounds and
' the last closing date, then seeds zero totals for newly opened stores. Daily closings read a
' StatMags row into a TotalPeriode Jour row and add the same amounts to the yearly running totals.
' Monthly closings do the same for each day with tickets that is still open, then write one Mois
' row for the month. Fiscal-year closings add up Mois rows into one Ann row, and the GetInfo
' functions compare ticket days against existing totals to fill the closing form.
Imports System.Transactions
Imports Syvoza.defs
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.dtStat.cStatCst

Public NotInheritable Class ClotureMgr

#Region "constantes"
    ''' <summary>
    ''' Cached copy of the stored LastClotureDate option, kept in step with it by
    ''' SetLastClotureDate; MustArchive and CheckPreviousCloture read it.
    ''' </summary>
    Private Shared _lastClotureDate As Date
    ''' <summary>
    ''' Last day of the current fiscal year, one year after _dateDebutExercice minus one day; stays
    ''' MinValue until Init runs.
    ''' </summary>
    Private Shared _dateClotureExercice As Date = Date.MinValue
    Private Shared _dateDebutExercice As Date = Date.MinValue
    ''' <summary>
    ''' Earliest date the closing module considers; Init uses it as the initial last closing date,
    ''' and MustArchive treats that value as "nothing closed yet".
    ''' </summary>
    Private Shared _ModuleClotureStartDate As Date = New Date(2018, 1, 1)
#End Region

#Region "Member"
    ''' <summary>
    ''' Store ids of open postes, refilled by each DetectNewMag call.
    ''' </summary>
    Private Shared _lstOpenedMag As New List(Of Integer)
#End Region

#Region "classes"
    ''' <summary>
    ''' Accumulator for one sales total and its five VAT amounts, used to carry StatMags figures
    ''' into TotalPeriode rows and yearly totals.
    ''' </summary>
    Private Class statInfo
        Public theDate As Date
        Public totVente As Decimal
        Public montantTVA1 As Decimal
        Public montantTVA2 As Decimal
        Public montantTVA3 As Decimal
        Public montantTVA4 As Decimal
        Public montantTVA5 As Decimal

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sums each amount over the list and leaves theDate unset. An empty list gives all zeros.
        ''' </summary>
        Public Sub New(ByVal lstStats As List(Of statInfo))
            Me.totVente = lstStats.Sum(Function(f) f.totVente)
            Me.montantTVA1 = lstStats.Sum(Function(f) f.montantTVA1)
            Me.montantTVA2 = lstStats.Sum(Function(f) f.montantTVA2)
            Me.montantTVA3 = lstStats.Sum(Function(f) f.montantTVA3)
            Me.montantTVA4 = lstStats.Sum(Function(f) f.montantTVA4)
            Me.montantTVA5 = lstStats.Sum(Function(f) f.montantTVA5)
        End Sub

        ''' <summary>
        ''' Adds another set of figures field by field, for building a running sum one day at a
        ''' time.
        ''' </summary>
        Public Sub Add(ByVal stat As statInfo)
            totVente += stat.totVente
            montantTVA1 += stat.montantTVA1
            montantTVA2 += stat.montantTVA2
            montantTVA3 += stat.montantTVA3
            montantTVA4 += stat.montantTVA4
            montantTVA5 += stat.montantTVA5
        End Sub
    End Class
#End Region

#Region "propriétées"
    Public Shared ReadOnly Property DateClotureExercice() As Date
        Get
            Return _dateClotureExercice
        End Get
    End Property

    Public Shared ReadOnly Property DateDebutExercice() As Date
        Get
            Return _dateDebutExercice
        End Get
    End Property

    Friend Shared ReadOnly Property ModuleClotureStartDate() As Date
        Get
            Return _ModuleClotureStartDate
        End Get
    End Property

#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' Private constructor, so the class is only used through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub
#End Region

#Region "publiques"
    Public Shared Sub Init()
        ' Development machines use an earlier module start date, so older test data falls inside
        ' the closing range.
        If cTools.IsDevSyvozaMachine Then
            _ModuleClotureStartDate = New Date(2016, 1, 1)
        End If
        ' The stored fiscal-year start is moved back a year if it is still in the future. For
        ' example, a start of 1 July Y read on 15 March Y gives 1 July Y-1 to 30 June Y.
        _dateDebutExercice = CDate(cMiscOpt.GetOption(cMiscOpt.MiscOpt.DateDebutExerciceFiscal)).Date
        If _dateDebutExercice > Now.Date Then _dateDebutExercice = _dateDebutExercice.AddYears(-1)
        _dateClotureExercice = _dateDebutExercice.AddYears(1).AddDays(-1)
        _lastClotureDate = cMiscOpt.GetDateOption(cMiscOpt.MiscOpt.LastClotureDate)
        ' An unset date option compares equal to Nothing, which means no closing has ever been
        ' recorded. The module start date is then saved so later checks have a baseline.
        If _lastClotureDate = Nothing Then
            SetLastClotureDate(_ModuleClotureStartDate)
        End If
        ' Must come after the fiscal bounds are computed, because the seeded AnnCourant and
        ' AnnPrecedent rows take their ranges from them.
        DetectNewMag()
    End Sub

    ''' <summary>
    ''' A store counts as new when it has open postes but no Perpetuel total. Each such store gets
    ''' zero Perpetuel, AnnCourant and AnnPrecedent rows, so later running-total updates find a row
    ''' to add to.
    ''' </summary>
    Private Shared Sub DetectNewMag()
        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            'Détecte si de nouveaux magasins ont étés ouverts et créé les totalPeriodes initiaux pour chaque.
            _lstOpenedMag = (From m In db.Postes Where m.isClosed = False And m.idMag IsNot Nothing Select CInt(m.idMag)).Distinct.ToList
            'Afin d'ajouter les totaux du magasin créé (pour éviter de repartir sur un magasin avec un solde de période à 0.
            Dim lstTotMag = (From m In db.TotalPeriodes Where m.typePeriode = TypePeriodeFiscale.Perpetuel).Select(Function(m) m.idMag).ToList
            ' Each open store id is checked against the list of stores that already have a
            ' Perpetuel row, so stores already seeded are skipped and running this again adds
            ' nothing.
            For Each idMag In _lstOpenedMag.Where(Function(i) Not lstTotMag.Any(Function(n) n = i))
                db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Perpetuel, .dateOperation = Now, .dateDebut = Now.Date, .dateFin = Now.Date, .idMag = idMag, .totalVenteTTC = 0, .MontantTVA1 = 0, .MontantTVA2 = 0, .MontantTVA3 = 0, .MontantTVA4 = 0, .MontantTVA5 = 0})
                db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.AnnCourant, .dateOperation = Now, .dateDebut = _dateDebutExercice, .dateFin = _dateClotureExercice, .idMag = idMag, .totalVenteTTC = 0, .MontantTVA1 = 0, .MontantTVA2 = 0, .MontantTVA3 = 0, .MontantTVA4 = 0, .MontantTVA5 = 0})
                ' The previous-year row covers the same range shifted back one year, matching what
                ' ClotureFiscaleExercicePrecedent later sums.
                db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.AnnPrecedent, .dateOperation = Now, .dateDebut = _dateDebutExercice.AddYears(-1), .dateFin = _dateClotureExercice.AddYears(-1), .idMag = idMag, .totalVenteTTC = 0, .MontantTVA1 = 0, .MontantTVA2 = 0, .MontantTVA3 = 0, .MontantTVA4 = 0, .MontantTVA5 = 0})
            Next

            ' Submits the pending inserts in one batch; if no new store was found there is nothing
            ' to insert.
            db.SubmitChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Returns True after telling the database to switch fiscal years, which happens once today is
    ''' past the end date of an AnnCourant row. First throws if no AnnCourant row exists.
    ''' </summary>
    Public Shared Function DetectPeriodeChange() As Boolean
        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' Only the first AnnCourant row found is read, and its end date stands for all stores.
            Dim dateClotureTotalPeriode As DateTime = (From m In db.TotalPeriodes Where m.typePeriode = TypePeriodeFiscale.AnnCourant Select m.dateFin).First()
            If Now.Date > dateClotureTotalPeriode Then
                db.ChangeExerciceFiscal()
                Return True
            End If
        End Using
        Return False
    End Function
#End Region

#Region "clôture"
    ''' <summary>
    ''' Closes one store-day. It reads that day's StatMags figures, inserts a Jour total, and adds
    ''' the figures to the yearly running total. If the month was already closed, the figures are
    ''' also added to its Mois row, so a late day does not leave the month short.
    ''' </summary>
    Friend Shared Sub ClotureFiscaleJour(theDate As Date, ByVal idMag As Integer)
        Dim myStats As statInfo
        Dim totalPeriodeMois As TotalPeriode

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' First throws when the store has no StatMags row for that day; GetInfoClotureJour
            ' only marks a day closable when such a row exists.
            myStats = (From s In db.StatMags Where s.idmag = idMag And s.date = theDate Select New statInfo() With {.totVente = s.totVente, .montantTVA1 = s.montantTVA1, .montantTVA2 = s.montantTVA2, .montantTVA3 = s.montantTVA3, .montantTVA4 = s.montantTVA4, .montantTVA5 = s.montantTVA5}).First
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Jour, .dateOperation = Now, .dateDebut = theDate, .dateFin = theDate, .idMag = idMag, .totalVenteTTC = myStats.totVente, .MontantTVA1 = myStats.montantTVA1, .MontantTVA2 = myStats.montantTVA2, .MontantTVA3 = myStats.montantTVA3, .MontantTVA4 = myStats.montantTVA4, .MontantTVA5 = myStats.montantTVA5})
            ' The month row is found by its first day, so it has to be fetched before changing it
            ' inside the transaction. Nothing means the month is still open and only the day and
            ' yearly totals change.
            totalPeriodeMois = (From t In db.TotalPeriodes Where t.idMag = idMag And t.dateDebut = cTools.FirstDayOfMonth(theDate) And t.typePeriode = TypePeriodeFiscale.Mois).FirstOrDefault

            ' The yearly update, the day insert, the month change and the log entries all run
            ' inside one scope. Any exception skips Complete, so the scope is not committed, and
            ' the error is rethrown wrapped.
            Using ts As New TransactionScope
                Try
                    UpdateTotaux(db, theDate, idMag, myStats)
                    If totalPeriodeMois IsNot Nothing Then
                        With totalPeriodeMois
                            .totalVenteTTC += myStats.totVente
                            .MontantTVA1 += myStats.montantTVA1
                            .MontantTVA2 += myStats.montantTVA2
                            .MontantTVA3 += myStats.montantTVA3
                            .MontantTVA4 += myStats.montantTVA4
                            .MontantTVA5 += myStats.montantTVA5
                        End With
                    End If
                    db.SubmitChanges()
                    ' The log shows the day's sales total, and the month log below shows the
                    ' updated month total after the day is added.
                    slCommun.Utils.LogOperation(idMag, String.Format("Clôture fiscale jour ({0:dd/MM/yyyy})", theDate), CDbl(myStats.totVente), 0, TypeOperation.ClotureFiscale)
                    If totalPeriodeMois IsNot Nothing Then
                        slCommun.Utils.LogOperation(idMag, String.Format("Modification clôture fiscale mois ({0:MMM/yyyy})", theDate), CDbl(totalPeriodeMois.totalVenteTTC), 0, TypeOperation.ClotureFiscale)
                    End If
                    ts.Complete()
                Catch ex As Exception
                    Throw New cTools.SyvozaException("Erreur de clôture", ex)
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Closes a store-month. Each day with tickets that has no Jour row yet gets one from its
    ''' StatMags figures. Only those newly closed days are added to the yearly total, because days
    ''' closed earlier already added theirs. The Mois row itself sums every StatMags row of the
    ''' month. Example: with 20 ticket days of which 15 are closed, 5 Jour rows are inserted,
    ''' statsMois holds those 5 days, nbJours is 5, and the Mois row holds all 20.
    ''' </summary>
    Friend Shared Sub ClotureFiscaleMois(theDate As Date, ByVal idMag As Integer)
        Dim nbJours As Integer = 0
        Dim lstDateExistantes As List(Of Date)
        Dim lstTotalPeriod As List(Of statInfo)
        Dim statsMois As New statInfo
        Dim statsNewTotal As statInfo
        Dim lstNewDateJours As List(Of Date)

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' Days of this month that already have a Jour total, used to skip days closed on their
            ' own.
            lstDateExistantes = (From t In db.TotalPeriodes Where t.idMag = idMag And t.typePeriode = TypePeriodeFiscale.Jour And t.dateDebut >= cTools.FirstDayOfMonth(theDate) And t.dateFin <= cTools.LastDayOfMonth(theDate) Select t.dateDebut).ToList
            lstTotalPeriod = (From s In db.StatMags Where s.idmag = idMag And s.date >= cTools.FirstDayOfMonth(theDate) And s.date <= cTools.LastDayOfMonth(theDate) Select New statInfo() With {.theDate = s.date, .totVente = s.totVente, .montantTVA1 = s.montantTVA1, .montantTVA2 = s.montantTVA2, .montantTVA3 = s.montantTVA3, .montantTVA4 = s.montantTVA4, .montantTVA5 = s.montantTVA5}).ToList
            ' Days that had at least one ticket on a caisse of this store. The join drops caisse
            ' days with no ticket.
            lstNewDateJours = (From c In db.Caisses Join t In db.Tickets On c.id Equals t.idCaisse Where c.idMag = idMag And c.date >= cTools.FirstDayOfMonth(theDate) And c.date <= cTools.LastDayOfMonth(theDate) Select c.date).Distinct.ToList

            For Each d In lstNewDateJours
                If Not lstDateExistantes.Any(Function(t) t = d) Then
                    ' First throws when a ticket day has no StatMags row; CanClotureMois only
                    ' allows the month when the StatMags row count equals the ticket-day count.
                    Dim st = lstTotalPeriod.First(Function(s) s.theDate = d)
                    db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Jour, .dateOperation = Now, .dateDebut = d, .dateFin = d, .idMag = idMag, .totalVenteTTC = st.totVente, .MontantTVA1 = st.montantTVA1, .MontantTVA2 = st.montantTVA2, .MontantTVA3 = st.montantTVA3, .MontantTVA4 = st.montantTVA4, .MontantTVA5 = st.montantTVA5})
                    statsMois.Add(st)
                    nbJours += 1
                End If
            Next
            ' The month total is built from all StatMags rows of the month, not from statsMois, so
            ' days closed earlier are included.
            statsNewTotal = New statInfo(lstTotalPeriod)
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Mois, .dateOperation = Now, .dateDebut = cTools.FirstDayOfMonth(theDate), .dateFin = cTools.LastDayOfMonth(theDate), .idMag = idMag, .totalVenteTTC = statsNewTotal.totVente, .MontantTVA1 = statsNewTotal.montantTVA1, .MontantTVA2 = statsNewTotal.montantTVA2, .MontantTVA3 = statsNewTotal.montantTVA3, .MontantTVA4 = statsNewTotal.montantTVA4, .MontantTVA5 = statsNewTotal.montantTVA5})

            Using ts As New TransactionScope
                Try
                    ' Adds only statsMois, the newly closed days, so days already counted in the
                    ' yearly total are not counted twice.
                    UpdateTotaux(db, theDate, idMag, statsMois)
                    db.SubmitChanges()
                    slCommun.Utils.LogOperation(idMag, String.Format("Clôture fiscale mois {0:MM/yyyy} (inclus {1} jours)", theDate, nbJours), CDbl(statsNewTotal.totVente), 0, TypeOperation.ClotureFiscale)
                    ts.Complete()
                Catch ex As Exception
                    Throw New cTools.SyvozaException("Erreur de clôture mensuelle", ex)
                End Try
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Closes the fiscal year before the current one, over its full range.
    ''' </summary>
    Friend Shared Sub ClotureFiscaleExercicePrecedent(ByVal idMag As Integer)
        ClotureFiscaleExercice(idMag, True)
    End Sub

    Private Shared Sub ClotureFiscaleExerciceCourant(ByVal idMag As Integer)
        ClotureFiscaleExercice(idMag, False)
    End Sub

    ''' <summary>
    ''' Adds up the store's Mois rows that lie fully inside the fiscal year and stores the result as
    ''' one Ann row. For the current year the range ends now, so only months already closed and
    ''' ended count. There is no transaction scope here; the insert and the log are separate steps.
    ''' </summary>
    Private Shared Sub ClotureFiscaleExercice(ByVal idMag As Integer, ByVal exercicePrecedent As Boolean)
        Dim debEx As Date
        Dim FinEx As Date
        If exercicePrecedent Then
            debEx = _dateDebutExercice.AddYears(-1)
            FinEx = _dateClotureExercice.AddYears(-1)
        Else
            debEx = _dateDebutExercice
            FinEx = Now
        End If

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' Grouping by the single filtered type gives at most one row with all sums. At least
            ' one closed month must exist in the range for res to carry figures.
            Dim res = (From t In db.TotalPeriodes Where t.typePeriode = TypePeriodeFiscale.Mois And t.dateDebut >= debEx And t.dateFin <= FinEx And t.idMag = idMag Group By typePeriode = t.typePeriode Into totVente = Sum(t.totalVenteTTC), montantTVA1 = Sum(t.MontantTVA1), montantTVA2 = Sum(t.MontantTVA2), montantTVA3 = Sum(t.MontantTVA3), montantTVA4 = Sum(t.MontantTVA4), montantTVA5 = Sum(t.MontantTVA5)).FirstOrDefault
            db.TotalPeriodes.InsertOnSubmit(New TotalPeriode With {.typePeriode = TypePeriodeFiscale.Ann, .dateOperation = Now, .dateDebut = debEx, .dateFin = FinEx, .idMag = idMag, .totalVenteTTC = res.totVente, .MontantTVA1 = res.montantTVA1, .MontantTVA2 = res.montantTVA2, .MontantTVA3 = res.montantTVA3, .MontantTVA4 = res.montantTVA4, .MontantTVA5 = res.montantTVA5})
            db.SubmitChanges()
            slCommun.Utils.LogOperation(idMag, String.Format("Clôture fiscale exercice {0:dd/MM/yyyy} - {1:dd/MM/yyyy}", debEx, FinEx), CDbl(res.totVente), 0, TypeOperation.ClotureFiscale)
        End Using
    End Sub

    ''' <summary>
    ''' Adds the figures to the current-year running total if the date falls in the cached fiscal
    ''' year, otherwise to the previous-year total. It uses the caller's DataContext so it runs
    ''' inside the caller's transaction scope.
    ''' </summary>
    Private Shared Sub UpdateTotaux(ByVal db As dcClotureDataContext, theDate As Date, idMag As Integer, ByVal stats As statInfo)
        Dim typePeriode As TypePeriodeFiscale
        If SamePeriodeFiscale(theDate) Then
            typePeriode = TypePeriodeFiscale.AnnCourant
        Else
            typePeriode = TypePeriodeFiscale.AnnPrecedent
        End If

        db.UpdateTotaux(typePeriode, idMag, stats.totVente, stats.montantTVA1, stats.montantTVA2, stats.montantTVA3, stats.montantTVA4, stats.montantTVA5)
    End Sub
#End Region

#Region "Retour d'infos pour FormCloture"
    ''' <summary>
    ''' Builds one row per store and ticket day in the range. A day is closed when a Jour total
    ''' exists, and closable when it is closed or has a StatMags row. With hideClosed, closed days
    ''' are left out, so every returned row shows isCloture False.
    ''' </summary>
    Friend Shared Function GetInfoClotureJour(ByVal magList As List(Of Integer), startDate As Date, endDate As Date, ByVal hideClosed As Boolean) As List(Of cClotureInfo)
        Dim lstResult As New List(Of cClotureInfo)
        Dim isCloture As Boolean

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            Dim lstMagDatesRedondant = (From c In db.Caisses
                                        Join t In db.Tickets On c.id Equals t.idCaisse
                                        Where magList.Contains(c.idMag) And c.date >= startDate And c.date <= endDate
                                        Select c.idMag, d = c.date).Distinct.ToList()
            ' Store/date pairs already closed by day, compared with the ticket pairs by store id
            ' and date.
            Dim lstMagDatesClotures = (From t In db.TotalPeriodes Where t.typePeriode = TypePeriodeFiscale.Jour And magList.Contains(t.idMag) And t.dateDebut >= startDate And t.dateDebut <= endDate Select t.idMag, d = t.dateDebut).ToList()

            ' Jours clôturables
            Dim lstMagDatesClosable = (From s In db.StatMags Where magList.Contains(s.idmag) And s.date >= startDate And s.date <= endDate Select idMag = s.idmag, d = s.date).ToList()

            If hideClosed Then
                ' Removes pairs that already have a Jour total. The same list is used for
                ' isCloture below.
                lstMagDatesRedondant = lstMagDatesRedondant.Except(lstMagDatesClotures).ToList()
            End If

            For Each s In lstMagDatesRedondant
                isCloture = Not hideClosed AndAlso lstMagDatesClotures.Contains(s)
                lstResult.Add(New cClotureInfo With {.idMag = s.idMag, .aDate = s.d, .isCloture = isCloture, .isCloturable = isCloture OrElse lstMagDatesClosable.Contains(s)})
            Next
        End Using
        Return lstResult
    End Function

    ''' <summary>
    ''' Gives one row per store and month with tickets, dated on the month's first day. A month is
    ''' closable when it is already closed or when CanClotureMois agrees. CanClotureMois opens its
    ''' own database context for each row.
    ''' </summary>
    Friend Shared Function GetInfoClotureMois(ByVal magList As List(Of Integer), startDate As Date, endDate As Date, ByVal hideClosed As Boolean) As List(Of cClotureInfo)
        Dim lstResult As New List(Of cClotureInfo)
        Dim isCloture As Boolean
        Dim isCloturable As Boolean

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' The inner Min takes the earliest ticket date of each store/year/month group, and
            ' FirstDayOfMonth turns it into that month's first day. The pair can then be compared
            ' with Mois rows, whose start date is also a first day.
            Dim lstMagDatesRedondant = (From c In db.Caisses
                                        Join t In db.Tickets On c.id Equals t.idCaisse
                                        Where magList.Contains(c.idMag) And c.date >= startDate And c.date <= endDate
                                        Group By idMag = c.idMag, yearNumber = c.date.Year, monthNumber = c.date.Month Into Group
                                        Select idMag, d = cTools.FirstDayOfMonth(Group.Min(Function(x) x.c.date))).Distinct.ToList()
            Dim lstMagDatesClotures = (From t In db.TotalPeriodes Where t.typePeriode = TypePeriodeFiscale.Mois And magList.Contains(t.idMag) And t.dateDebut >= startDate And t.dateDebut <= endDate Select t.idMag, d = t.dateDebut).ToList()

            If hideClosed Then
                lstMagDatesRedondant = lstMagDatesRedondant.Except(lstMagDatesClotures).ToList()
            End If

            For Each s In lstMagDatesRedondant
                isCloture = Not hideClosed AndAlso lstMagDatesClotures.Contains(s)
                isCloturable = CanClotureMois(s.d, s.idMag)
                ' A month already closed is always shown as closable, whatever CanClotureMois
                ' returns.
                lstResult.Add(New cClotureInfo With {.idMag = s.idMag, .aDate = s.d, .isCloture = isCloture, .isCloturable = If(isCloture, True, isCloturable)})
            Next
        End Using
        Return lstResult
    End Function

    ''' <summary>
    ''' Fiscal-year report for the previous year, using the same rules as GetInfoClotureExercice.
    ''' </summary>
    Friend Shared Function GetInfoClotureExercicePrecedent(ByVal magList As List(Of Integer)) As List(Of cClotureInfo)
        Return GetInfoClotureExercice(magList, True)
    End Function

    Private Shared Function GetInfoClotureExerciceCourant(ByVal magList As List(Of Integer)) As List(Of cClotureInfo)
        Return GetInfoClotureExercice(magList, False)
    End Function

    ''' <summary>
    ''' Gives one row per store with tickets in the fiscal year. A store is closed when an Ann row
    ''' starts on the year's first day. It is closable when closed or when every month with tickets
    ''' already has a Mois row.
    ''' </summary>
    Private Shared Function GetInfoClotureExercice(ByVal magList As List(Of Integer), ByVal exercicePrecedent As Boolean) As List(Of cClotureInfo)
        Dim sDateDebut As Date
        Dim sDateFin As Date
        Dim lstResult As New List(Of cClotureInfo)
        If exercicePrecedent Then
            sDateDebut = _dateDebutExercice.AddYears(-1)
            sDateFin = _dateClotureExercice.AddYears(-1)
        Else
            sDateDebut = _dateDebutExercice
            sDateFin = Now
        End If
        Dim lisMagRedondant As List(Of Integer)
        Dim lstMagNonClosIncomplet As List(Of Integer)
        Dim lstMagCloturesExercice As List(Of Integer)

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            Dim lstMagDatesClosableRedondant = (From c In db.Caisses
                                                Join t In db.Tickets On c.id Equals t.idCaisse
                                                Where magList.Contains(c.idMag) And c.date >= sDateDebut And c.date <= sDateFin
                                                Group By idMag = c.idMag, yearNumber = c.date.Year, monthNumber = c.date.Month Into Group
                                                Select idMag, d = cTools.FirstDayOfMonth(Group.Min(Function(x) x.c.date))).Distinct.ToList()

            lisMagRedondant = lstMagDatesClosableRedondant.Select(Function(x) x.idMag).Distinct.ToList
            ' No ticket activity in the range gives an empty list, and the later queries are
            ' skipped.
            If lisMagRedondant.Count = 0 Then Return lstResult

            Dim lstMagDatesCloturesMois = (From t In db.TotalPeriodes Where t.typePeriode = TypePeriodeFiscale.Mois And magList.Contains(t.idMag) And t.dateDebut >= sDateDebut And t.dateDebut <= sDateFin Select t.idMag, d = t.dateDebut).ToList()
            ' Stores with at least one ticket month that has no Mois total; any of these blocks
            ' closing the year for that store.
            lstMagNonClosIncomplet = lstMagDatesClosableRedondant.Except(lstMagDatesCloturesMois).Select(Function(x) x.idMag).Distinct.ToList
            lstMagCloturesExercice = (From t In db.TotalPeriodes Where t.typePeriode = TypePeriodeFiscale.Ann And magList.Contains(t.idMag) And t.dateDebut = sDateDebut Select t.idMag).ToList()

            For Each idMag In lisMagRedondant
                lstResult.Add(New cClotureInfo With {.idMag = idMag, .aDate = sDateDebut, .isCloture = lstMagCloturesExercice.Contains(idMag), .isCloturable = lstMagCloturesExercice.Contains(idMag) OrElse Not lstMagNonClosIncomplet.Contains(idMag)})
            Next
        End Using
        Return lstResult
    End Function

    ''' <summary>
    ''' Returns True when the month is not the current month and every day with tickets has a
    ''' StatMags row, judged by counts. Example: 20 distinct ticket days with 20 StatMags rows gives
    ''' True; with 19 rows it gives False.
    ''' </summary>
    Private Shared Function CanClotureMois(ByVal theDate As Date, ByVal idMag As Integer) As Boolean
        'Test sur mois précédent
        If theDate.Month = Now.Month AndAlso theDate.Year = Now.Year Then
            Return False
        End If
        Dim nbJours As Integer

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' Counts distinct caisse dates that have tickets, so several caisses on the same day
            ' count once.
            nbJours = (From c In db.Caisses
                       Join t In db.Tickets On c.id Equals t.idCaisse
                       Where c.idMag = idMag And c.date >= cTools.FirstDayOfMonth(theDate) And c.date <= cTools.LastDayOfMonth(theDate)
                       Select c.date).Distinct.Count
            Return (From s In db.StatMags Where s.idmag = idMag And s.date >= cTools.FirstDayOfMonth(theDate) And s.date <= cTools.LastDayOfMonth(theDate) Select s.date).Count = nbJours
        End Using
    End Function

#End Region

#Region "détections"
    ''' <summary>
    ''' Returns False while the last closing date is still the module start, meaning nothing has
    ''' been closed. Otherwise it returns True when no archive date is stored or the last closing is
    ''' later than the archive date.
    ''' </summary>
    Public Shared Function MustArchive() As Boolean
        If _lastClotureDate = _ModuleClotureStartDate Then
            Return False
        Else
            Dim archiveDate = cMiscOpt.GetDateOption(cMiscOpt.MiscOpt.ArchivedToDate)
            Return archiveDate = Nothing OrElse _lastClotureDate > archiveDate
        End If
    End Function

    ''' <summary>
    ''' Returns a message text, empty when there is nothing to report. It counts stores with tickets
    ''' in the checked month that lack a Mois total. It also warns when the previous fiscal year was
    ''' not closed once the new year is at least ten days old.
    ''' </summary>
    Public Shared Function CheckPreviousCloture() As String
        Dim checkFirstMonthDate As Date
        'Si on est avant le 10 fÉvrier de l'année courrante, on ne teste pas sur l'année précédente (le solde exercice ne sauvegardant que les 2 dernières années)
        If Now.Date < New Date(_ModuleClotureStartDate.Year, 2, 10) Then
            Return ""
        End If
        Dim errStr As New Text.StringBuilder
        ' From the 10th onward, last month must be closed; before the 10th, the check looks one
        ' month further back. For example, the 15th of April checks March, and the 5th of April
        ' checks February.
        If Now.Day >= 10 Then
            checkFirstMonthDate = cTools.FirstDayOfMonth(Now.AddMonths(-1))
        Else
            checkFirstMonthDate = cTools.FirstDayOfMonth(Now.AddMonths(-2))
        End If
        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            'Mois non clos (qui devront être clos avant de clore le mois courant.
            ' - Jours de mois du mois précédent.
            Dim lstMagRedondant = (From c In db.Caisses
                                   Join t In db.Tickets On c.id Equals t.idCaisse
                                   Where c.date >= checkFirstMonthDate And c.date <= cTools.LastDayOfMonth(checkFirstMonthDate)
                                   Select c.idMag).Distinct.ToList
            Dim lstMagCloturesMois = (From t In db.TotalPeriodes Where t.typePeriode = TypePeriodeFiscale.Mois And t.dateDebut = checkFirstMonthDate Select t.idMag).ToList()
            Dim magNonClos = lstMagRedondant.Except(lstMagCloturesMois)

            If magNonClos.Count <> 0 Then
                errStr.AppendFormat("Il reste {0} magasins à clôturer sur le mois précédent.", magNonClos.Count)
                errStr.AppendLine()
            End If

            ' A last closing date before the current fiscal start means no closing has been
            ' recorded in this year, which is read as the previous year still being open.
            If _lastClotureDate < _dateDebutExercice Then
                If Now.Date >= _dateDebutExercice.AddDays(10) Then
                    errStr.Append("L'année précédente n'a pas été clôturée")
                End If
            End If
        End Using
        Return errStr.ToString
    End Function
#End Region

#Region "privés"
    ''' <summary>
    ''' Updates the cached value and the stored option together, so later reads in this process and
    ''' later Init calls agree.
    ''' </summary>
    Friend Shared Sub SetLastClotureDate(ByVal aDate As Date)
        _lastClotureDate = aDate
        cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.LastClotureDate, _lastClotureDate)
    End Sub

    ''' <summary>
    ''' The check is inclusive at both ends and ignores the time of day. It uses the bounds cached
    ''' by Init.
    ''' </summary>
    Private Shared Function SamePeriodeFiscale(ByVal theDate As Date) As Boolean
        Return theDate.Date >= _dateDebutExercice And theDate.Date <= _dateClotureExercice
    End Function

    ''' <summary>
    ''' True only for the month whose last day is the cached fiscal-year end date.
    ''' </summary>
    Private Shared Function IsLastMonthOfPeriode(ByVal theDate As Date) As Boolean
        Return cTools.LastDayOfMonth(theDate) = _dateClotureExercice
    End Function
#End Region

End Class
