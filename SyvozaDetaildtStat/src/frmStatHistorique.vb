' Shows a purchase or sales history over a date range, with one grid row per day, week or month,
' and each row summing quantity, purchase total and sale total for that period. FillGrid picks a
' data view from the stat kind, the article selector and the GC filter. It builds the shared
' filterConditions with the article or product filter, then cuts the range into periods and calls
' AddHistRow for each one. AddHistRow swaps in that period's two date conditions, refills
' DSStatAVHist and appends the row. The grouping in curGroupBy is read by the radio buttons, saved
' options, CheckDateRange, the graph and the report headers.
Option Strict On
Option Explicit On

Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmStatHistorique

    ''' <summary>
    ''' Possibles moyens de regroupement de l'historique
    ''' </summary>
    Private Enum HistGroupByEnum
        ''' <summary>
        ''' The numeric values 0, 1 and 2 of these members are used directly as indexes into
        ''' groupList and are persisted as the "Group" option, so their order must not change.
        ''' </summary>
        jour
        sem
        mois
    End Enum
    ''' <summary>
    ''' Structure décrivant un groupe de dates de l'historique
    ''' </summary>
    Private Structure Group
        ''' <summary>
        ''' maxLinesG caps how many periods the graph plots for this grouping; it does not limit the
        ''' grid itself.
        ''' </summary>
        Private typeG As HistGroupByEnum
        Private nomG As String
        Private maxLinesG As Integer

        Public ReadOnly Property typeGroup() As HistGroupByEnum
            Get
                Return typeG
            End Get
        End Property

        Public ReadOnly Property nomGroup() As String
            Get
                Return nomG
            End Get
        End Property

        Public ReadOnly Property maxLinesGroup() As Integer
            Get
                Return maxLinesG
            End Get
        End Property

        Public Sub New(ByVal typeG As HistGroupByEnum, ByVal nomG As String, ByVal maxLinesG As Integer)
            Me.typeG = typeG
            Me.nomG = nomG
            Me.maxLinesG = maxLinesG
        End Sub
    End Structure
    ''' <summary>
    ''' Les colonnes du tableau de résultat
    ''' </summary>
    Private Enum colDef
        ''' <summary>
        ''' Each value is a grid column index and must stay in the same order as the entries of
        ''' myColList.
        ''' </summary>
        num
        dateDebut
        dateFin
        qtt
        pat
        pvt
        txMarque
        lastCol
    End Enum
    ''' <summary>
    ''' Type de stat voulue
    ''' </summary>
    Dim typeStat As slCommun.defs.TypeStatEnum
    Dim currentDataView As C1.Data.C1DataView

    ''' <summary>
    ''' Holds the article or product filter for the current FillGrid run, plus the current period's
    ''' two date conditions; it is set to Nothing once the run ends.
    ''' </summary>
    Dim filterConditions As C1.Data.FilterConditions
    ''' <summary>
    ''' These remember the date conditions last added by AddHistRow, so the next period can remove
    ''' exactly them before adding its own.
    ''' </summary>
    Dim dateFromCondition As C1.Data.FilterCondition = Nothing
    Dim dateToCondition As C1.Data.FilterCondition = Nothing
    ''' <summary>
    ''' Counts the rows actually added in the current FillGrid run; it gives both the row number
    ''' shown and the result count returned.
    ''' </summary>
    Dim nbResultLines As Integer
    Dim myColList As List(Of cGridColDesc) = New List(Of cGridColDesc)( _
        New cGridColDesc() {New cGridColDesc("N°", cGridColDesc.gridColType.IDtype), _
            New cGridColDesc("Début", cGridColDesc.gridColType.DateType), _
            New cGridColDesc("Fin", cGridColDesc.gridColType.DateType), _
            New cGridColDesc("Quantité", cGridColDesc.gridColType.NumType, 2), _
            New cGridColDesc("P. Achat", cGridColDesc.gridColType.PriceType, 2), _
            New cGridColDesc("P. Vente", cGridColDesc.gridColType.PriceType, 2), _
            New cGridColDesc("Tx Marque", cGridColDesc.gridColType.PercentType)})

    ''' <summary>
    ''' The array order matches HistGroupByEnum (jour, sem, mois), because entries are looked up
    ''' with CInt(curGroupBy).
    ''' </summary>
    Dim groupList() As Group = {New Group(HistGroupByEnum.jour, "Jour", 100), _
            New Group(HistGroupByEnum.sem, "Semaine", 52), _
            New Group(HistGroupByEnum.mois, "Mois", 36)}

    Dim curGroupBy As HistGroupByEnum = HistGroupByEnum.mois


    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajouter une initialisation quelconque après l'appel InitializeComponent()
        If Not DesignMode Then
            ' The designer's product filter is replaced by a quick or full variant, built from the
            ' existing control, and then put back into szDialog.
            szDialog.Controls.Remove(UcProdFilter1)
            If slBase.defs.MyPoste.LoadSimpleProductFilter Then
                UcProdFilter1 = New slStVt.ucProdFilterQuick(UcProdFilter1)
            Else
                UcProdFilter1 = New slStVt.ucProdFilter(UcProdFilter1)
            End If
            szDialog.Controls.Add(UcProdFilter1)
        End If
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.asVertical
        ColList = myColList
        ' Registers txMarque as the ratio column derived from pvt and pat, using the colDef
        ' indexes.
        AddAverageCol(CInt(colDef.txMarque), CInt(colDef.pvt), CInt(colDef.pat))
        rankCol = CInt(colDef.num)
        frozenCols = 1
        fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None

        RequiredAccess = slBase.UserAccess.acc_write
    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()

        ' The date selector starts on today for both bounds, so the default range gives a single
        ' period.
        ucDateSel.InitValues(Now, Now)
        UcProdFilter1.Init(False)
    End Sub

    Public Shadows Function ShowDialog(ByVal typeStat As slCommun.defs.TypeStatEnum) As System.Windows.Forms.DialogResult
        ' typeStat is stored before the base ShowDialog runs, so the overrides that read it
        ' (FillGrid, option loading and saving) see the chosen purchase or sales mode.
        Me.typeStat = typeStat
        If typeStat = slCommun.defs.TypeStatEnum.typeStatA Then
            Me.Text = "Historique des achats"
            SetIcon(My.Resources.StatAHist_16)
            UcGCFilter1.Visible = False
        Else
            Me.Text = "Historique des ventes"
            SetIcon(My.Resources.StatVHist_16)
            'Masquer le filtre multi GC si on ne peut pas utiliser le PR
            If Not Utils.CanUsePR Then
                UcGCFilter1.Visible = False
            End If
        End If

        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        'Masque les colonnes PA si l'accès est restreint
        fgResult.Cols(CInt(colDef.pat)).Visible = Utils.CanViewPA
        ' The margin rate column is hidden along with the purchase total, since the rate is
        ' computed from purchase prices.
        fgResult.Cols(CInt(colDef.txMarque)).Visible = Utils.CanViewPA
    End Sub

    Protected Overrides Function FillGrid() As Integer
        ' IdArt -2 means an unreadable barcode and gives an empty result; -1 means no single
        ' article, so the product filter string applies instead; any other value selects one
        ' article.
        Dim idArt As Long = UcProdFilter1.IdArt
        'Chargement de l'historique
        If idArt = -2 Then
            SyvozaMessage.Show("Format de code barre erroné", "Erreur", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End If
        nbResultLines = 0

        'Mise à jour des options d'affichage selon la périodicité choisie
        If rbJour.Checked Then
            fgResult.Cols(CInt(colDef.dateFin)).Visible = False
            fgResult.Cols(CInt(colDef.dateDebut)).Caption = "Date"
        Else
            fgResult.Cols(CInt(colDef.dateFin)).Visible = True
            fgResult.Cols(CInt(colDef.dateDebut)).Caption = "Début"
            fgResult.Cols(CInt(colDef.dateFin)).Caption = "Fin"
        End If

        If typeStat = slCommun.defs.TypeStatEnum.typeStatA Then
            If idArt = -1 Then
                currentDataView = dvStatHistAchat
            Else
                currentDataView = dvStatHistAchatArt
            End If
        Else
            If idArt = -1 Then
                Select Case UcGCFilter1.SelectedMode
                    Case slCommun.defs.GCFilterMode.All_mode
                        currentDataView = dvStatHistVente
                    Case slCommun.defs.GCFilterMode.NoGC_mode
                        currentDataView = dvStatHistVenteHorsGC
                    Case slCommun.defs.GCFilterMode.GC_mode
                        currentDataView = dvStatHistVenteGC
                End Select
            Else
                Select Case UcGCFilter1.SelectedMode
                    Case slCommun.defs.GCFilterMode.All_mode
                        currentDataView = dvStatHistVenteArt
                    Case slCommun.defs.GCFilterMode.NoGC_mode
                        currentDataView = dvStatHistVenteArtHorsGC
                    Case slCommun.defs.GCFilterMode.GC_mode
                        currentDataView = dvStatHistVenteArtGC
                End Select
            End If
        End If
        ' Each period's sums are computed over the whole view, so the sort order does not affect
        ' the totals.
        currentDataView.Sort = "date"
        filterConditions = New C1.Data.FilterConditions
        ' These are reset so that the first AddHistRow call does not try to remove conditions from
        ' a previous run's collection.
        dateFromCondition = Nothing
        dateToCondition = Nothing
        If idArt <> -1 Then
            filterConditions.Add(New C1.Data.FilterCondition(DSStatAVHist, currentDataView.TableName, "idArt=" & idArt))
        Else
            Dim tmpFilter As String = UcProdFilter1.Filter
            ' An empty product filter adds no condition, so every article in the chosen view is
            ' counted.
            If tmpFilter.Length <> 0 Then
                filterConditions.Add(New C1.Data.FilterCondition(DSStatAVHist, currentDataView.TableName, tmpFilter))
            End If
        End If

        Dim startDate As DateTime = ucDateSel.StartDate
        Dim endDate As DateTime = ucDateSel.EndDate
        Dim i As DateTime
        Dim ed As DateTime
        Dim ed2 As DateTime
        Select Case curGroupBy
            Case HistGroupByEnum.jour
                'Faire un groupe par jour

                i = startDate
                ' One row per calendar day from start to end inclusive; for example, a three-day
                ' range produces three rows.
                While i.CompareTo(endDate) <= 0
                    AddHistRow(i, i)
                    i = i.AddDays(1)
                End While
            ' DateDiff with WeekOfYear and the default Sunday first day counts Sunday boundaries,
            ' so zero means both dates fall in the same Sunday-to-Saturday week.
            Case HistGroupByEnum.sem
                ' Par semaine
                If DateDiff(DateInterval.WeekOfYear, startDate, endDate) = 0 Then
                    ' Si la date de départ et d'arrivée sont les mêmes il n'y a qu'un groupe
                    AddHistRow(startDate, endDate)
                Else
                    ' Le 1er groupe va jusqu'au premier samedi soir (dimanche 00h00)
                    ed = startDate.AddDays(6 - CInt(startDate.DayOfWeek))
                    ' DayOfWeek is Sunday=0, so 6 minus it reaches the Saturday of the start week;
                    ' for example, a Wednesday start (3) gives a first row Wednesday to Saturday.
                    AddHistRow(startDate, ed)
                    ' Le dernier groupe initie au dernier samedi matin (00h00) qui précède la dernière date
                    ed2 = endDate.AddDays(0 - CInt(endDate.DayOfWeek))
                    ' Construire tous les groupes entre ces deux dates semaine par semaine par de 0:00 et finissant à 23:59:59:999
                    ' Chaque nouvelle semaine commence au précédent samedi soir minuit (00h00)
                    i = ed.AddDays(1)
                    ' ed2 is the Sunday on or before endDate. Example: starting on a Wednesday
                    ' (day 0) and ending on the Tuesday 13 days later gives rows for days 0–3,
                    ' then 4–10 (one loop pass, since day 11 is not before ed2 at day 11), then
                    ' 11–13.
                    While (i.CompareTo(ed2) < 0)
                        ed = i.AddDays(6)
                        AddHistRow(i, ed)
                        i = ed.AddDays(1)
                    End While
                    'Dernier intervale
                    AddHistRow(i, endDate)
                End If
            ' DateDiff with Month counts month boundaries, so zero means both dates fall in the
            ' same month and year and give a single row.
            Case HistGroupByEnum.mois
                'Par mois
                If DateDiff(DateInterval.Month, startDate, endDate) = 0 Then
                    AddHistRow(startDate, endDate)
                Else
                    ' The first period runs from the start date to the last day of its month.
                    ed = New DateTime(startDate.Year, startDate.Month, DateTime.DaysInMonth(startDate.Year, startDate.Month))
                    AddHistRow(startDate, ed)

                    ed2 = New DateTime(endDate.Year, endDate.Month, DateTime.DaysInMonth(endDate.Year, endDate.Month))
                    ' ed2 is the end of the month before endDate's month; AddMonths clamps the day
                    ' when that month is shorter, which still leaves it after that month's first
                    ' day.
                    ed2 = ed2.AddMonths(-1)

                    i = ed.AddDays(1)
                    ' Example: starting on the 10th of month M and ending on the 5th of M+3 gives
                    ' rows from the 10th to the end of M, whole months M+1 and M+2, then the 1st
                    ' to the 5th of M+3.
                    While (i.CompareTo(ed2) < 0)
                        ed = i.AddMonths(1).AddDays(-1)
                        AddHistRow(i, ed)
                        i = ed.AddDays(1)
                    End While
                    'Dernier intervale
                    AddHistRow(i, endDate)
                End If
        End Select

        ' The collection is released once all periods are added; AddHistRow must only run from
        ' inside FillGrid, while it is set.
        filterConditions = Nothing

        Return nbResultLines
    End Function

    Private Sub AddHistRow(ByVal fromDate As DateTime, ByVal toDate As DateTime)
        ' The two date conditions are always added and removed together, so testing one of them
        ' covers both.
        If dateFromCondition IsNot Nothing Then
            filterConditions.Remove(dateFromCondition)
            filterConditions.Remove(dateToCondition)
        End If

        ' CONVERT style 103 reads the text as day/month/year, so this depends on ToShortDateString
        ' producing that order; the time part is dropped, so both bounds fall on midnight of their
        ' day.
        dateFromCondition = New C1.Data.FilterCondition(DSStatAVHist, currentDataView.TableName, "[date] >= CONVERT(DATETIME, '" & fromDate.ToShortDateString & "', 103)")
        dateToCondition = New C1.Data.FilterCondition(DSStatAVHist, currentDataView.TableName, "[date] <= CONVERT(DATETIME, '" & toDate.ToShortDateString & "', 103)")

        filterConditions.Add(dateFromCondition)
        filterConditions.Add(dateToCondition)
        Dim qtt As Decimal
        Dim spa As Double
        Dim spv As Double

        ' Only the current view's table is filled, so Compute below sums just this period's
        ' filtered rows.
        Dim tables() As String = {currentDataView.TableName}

        DSStatAVHist.Clear()
        Try
            DSStatAVHist.Clear()
            DSStatAVHist.Fill(filterConditions, tables)

            'Ne pas afficher les lignes vides ?
            If chkHideEmptyLines.Checked AndAlso currentDataView.Count = 0 Then
                Return
            End If

            Dim curRow As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add
            nbResultLines += 1

            ' Compute returns one aggregate per period over the rows just filled.
            qtt = CDec(currentDataView.DataTable.Compute("sum(qtt)", qtt.GetType, ""))
            spa = CDbl(currentDataView.DataTable.Compute("Sum(pa)", spa.GetType, ""))
            spv = CDbl(currentDataView.DataTable.Compute("Sum(pv)", spv.GetType, ""))
            curRow.Item(CInt(colDef.num)) = nbResultLines
            curRow.Item(CInt(colDef.dateDebut)) = fromDate
            curRow.Item(CInt(colDef.dateFin)) = toDate
            curRow.Item(CInt(colDef.qtt)) = qtt
            curRow.Item(CInt(colDef.pat)) = spa
            curRow.Item(CInt(colDef.pvt)) = spv
            ' The margin rate is sale total divided by purchase total; for example, purchases of
            ' 80 and sales of 100 give 1.25. A zero purchase total gives 0 rather than a division.
            If spa <> 0 Then
                curRow.Item(CInt(colDef.txMarque)) = spv / spa
            Else
                curRow.Item(CInt(colDef.txMarque)) = 0.0
            End If
        Catch ex As System.Data.SqlClient.SqlException
            ' For a SqlException containing "Expiration", the period is shown as a red row holding
            ' only its dates, without a number or sums and without incrementing nbResultLines; any
            ' other SqlException propagates to the caller.
            If cTools.ExceptionContains(ex, "Expiration") Then
                Dim curRow As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add
                curRow.Style.ForeColor = Drawing.Color.Red
                curRow.Item(CInt(colDef.dateDebut)) = fromDate
                curRow.Item(CInt(colDef.dateFin)) = toDate
            Else
                Throw ex
            End If
        End Try
    End Sub

    Private Sub CheckDateRange()
        Dim c As Long
        Dim s As String = ""
        Select Case curGroupBy
            Case HistGroupByEnum.jour
                c = DateDiff(DateInterval.Day, ucDateSel.StartDate, ucDateSel.EndDate)
            Case HistGroupByEnum.sem
                c = DateDiff(DateInterval.WeekOfYear, ucDateSel.StartDate, ucDateSel.EndDate)
            Case HistGroupByEnum.mois
                c = DateDiff(DateInterval.Month, ucDateSel.StartDate, ucDateSel.EndDate)
        End Select
        ' c counts boundaries, so c + 1 is the number of periods; for example, months from the 1st
        ' of one month to the 1st of a month 40 months later gives 41, over the 36 cap, so a
        ' warning is shown.
        If c + 1 > groupList(CInt(curGroupBy)).maxLinesGroup Then
            s = "Attention: le graphique sera limité aux " & groupList(CInt(curGroupBy)).maxLinesGroup & " premiers éléments de la plage de date sélectionnée"
        End If

        ' An empty string clears the warning on btGraph when the range fits the cap.
        Err.SetError(btGraph, s)
    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)

        ' The graph button follows the other action buttons, so it is usable only while results
        ' match the current criteria.
        btGraph.Enabled = enable
    End Sub

    Protected Overrides Sub PrintGraph(Optional ByVal fileName As String = Nothing)
        'Ne garder que les records visibles dans la grille
        Dim maxX As Integer = Math.Min(dataRows, groupList(CInt(curGroupBy)).maxLinesGroup)
        Dim i As Integer

        Dim quantite(maxX - 1) As Integer
        Dim datexAxes(maxX - 1) As String
        Dim nlxAxes(maxX - 1) As Integer
        Dim paxAxes(maxX - 1) As String
        Dim pvxAxes(maxX - 1) As String
        Dim curRow As C1.Win.C1FlexGrid.Row

        For i = 0 To maxX - 1
            curRow = fgResult.Rows(i + firstDataRow)
            datexAxes(i) = CDate(curRow.Item(CInt(colDef.dateDebut))).ToShortDateString
            If Not rbJour.Checked Then
                datexAxes(i) &= " - " & CDate(curRow.Item(CInt(colDef.dateFin))).ToShortDateString
            End If
            ' The row number feeds the X axis and the quantity feeds the Y axis; CInt rounds
            ' fractional quantities for the chart only.
            quantite(i) = CInt(curRow.Item(CInt(colDef.num)))
            nlxAxes(i) = CInt(curRow.Item(CInt(colDef.qtt)))
            If Utils.CanViewPA Then
                ' Prices become labels rounded to two decimals, and the purchase label stays empty
                ' when the user cannot view purchase prices.
                paxAxes(i) = Math.Round(CDbl(curRow.Item(CInt(colDef.pat))), 2).ToString & " €"
            Else
                paxAxes(i) = ""
            End If
            pvxAxes(i) = Math.Round(CDbl(curRow.Item(CInt(colDef.pvt))), 2).ToString & " €"

        Next

        Using GraphForm As New slCommun.frmGraph
            GraphForm.SetData(quantite, nlxAxes, 0)
            GraphForm.SetAxesText("N° " & groupList(CInt(curGroupBy)).nomGroup, "Quantités")

            If Utils.CanViewPA Then
                GraphForm.AddHiddenData("Prix achat", paxAxes, "Prix vente", pvxAxes)
            Else
                GraphForm.AddHiddenData("Prix vente", pvxAxes)
            End If
            GraphForm.AddExtendedXData(datexAxes)

            'Compléter les titres textuels avec les infos de stats
            Dim t As String = Me.Text & " " & "groupé par " & groupList(CInt(curGroupBy)).nomGroup.ToLower & "."
            t &= vbCrLf & slCommun.defs.gMagSelector.Title

            t &= vbCrLf & "Du " & ucDateSel.StartDateStr() & " au " & ucDateSel.EndDateStr() & "." & vbCrLf
            If UcProdFilter1.Filter.Length <> 0 Then
                t &= vbCrLf & UcProdFilter1.FormatedTextResult
            End If

            ' The totals in the title come from the grid's total row, not from the capped arrays,
            ' so they cover every period.
            curRow = fgResult.Rows(totalRow)
            If Utils.CanViewPA Then
                t &= vbCrLf & String.Format("Totaux: P.V.={0:C}, P.A.={1:C}, Tx. Marque={2:F2}, Quantité={3:G}", curRow.Item(CInt(colDef.pvt)), curRow.Item(CInt(colDef.pat)), curRow.Item(CInt(colDef.txMarque)), curRow.Item(CInt(colDef.qtt)))
            Else
                t &= vbCrLf & String.Format("Totaux: P.V.={0:C}, Quantité={1:G}", curRow.Item(CInt(colDef.pvt)), curRow.Item(CInt(colDef.qtt)))
            End If

            GraphForm.SetTitle(t)

            GraphForm.SetGrid(fgResult)

            GraphForm.ShowDialog(fileName)
        End Using
    End Sub

    Protected Overrides Sub PrepareHeaders()
        'Compléter les titres textuels avec les infos de stats
        SetDefaultHeaderTable(ucDateSel)

        'Compléter les titres textuels avec les infos produits
        If UcProdFilter1.HasFilter Then
            ' With a product filter present, filterTable is replaced by the filter's own header
            ' table.
            filterTable = UcProdFilter1.GetFilterHeader(cp)
        End If

        If UcGCFilter1.Visible Then
            ' Writing at row index Rows.Count puts the GC filter text just after the last existing
            ' row of filterTable.
            filterTable.Cells(filterTable.Rows.Count, 0).Text = UcGCFilter1.GetPrintableText
        End If

    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return Me.Text & " " & "groupé par " & groupList(CInt(curGroupBy)).nomGroup.ToLower
    End Function

    Private Sub btGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGraph.Click
        PrintGraph()
    End Sub

    Private Sub frmHistorique_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F6
                ' F6 honours the button state, so the shortcut cannot chart stale or missing
                ' results.
                If btGraph.Enabled Then
                    PrintGraph()
                End If
        End Select
    End Sub

#Region "Evènements du contrôle du filtre produit"

    Private Sub ucDateSel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateSel.ValueChanged
        ' initializingForm stops these handlers from reacting while the form loads its values, for
        ' example when LoadDialogOptions sets the radio buttons.
        If Not initializingForm Then
            CheckDateRange()
            ' Any change of dates, grouping or product filter invalidates the shown results until
            ' a new search runs.
            EnableActionButtons(False)
        End If
    End Sub

    Private Sub rbJour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbJour.CheckedChanged
        If Not initializingForm Then
            curGroupBy = HistGroupByEnum.jour
            CheckDateRange()
            EnableActionButtons(False)
        End If
    End Sub

    Private Sub rbSem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSem.CheckedChanged
        If Not initializingForm Then
            curGroupBy = HistGroupByEnum.sem
            CheckDateRange()
            EnableActionButtons(False)
        End If
    End Sub

    Private Sub rbMois_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMois.CheckedChanged
        If Not initializingForm Then
            curGroupBy = HistGroupByEnum.mois
            CheckDateRange()
            EnableActionButtons(False)
        End If
    End Sub

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FindArt(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FindArt
        ' Finding an article through the product filter starts the search directly.
        ProcessStartSearch()
    End Sub

#End Region


    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        ' The GC mode is saved only under the same condition that loads it, for sales when PR can
        ' be used.
        If typeStat = slCommun.defs.TypeStatEnum.typeStatV AndAlso Utils.CanUsePR Then slBase.defs.gDialogOptMgr.SetOption(Me, "GCMode", CInt(UcGCFilter1.SelectedMode).ToString)
        slBase.defs.gDialogOptMgr.SetOption(Me, "Group", CInt(curGroupBy).ToString)
        slBase.defs.gDialogOptMgr.SetOption(Me, chkHideEmptyLines)

    End Sub

    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        If typeStat = slCommun.defs.TypeStatEnum.typeStatV AndAlso Utils.CanUsePR Then UcGCFilter1.SelectedMode = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "GCMode", "0"), slCommun.defs.GCFilterMode)
        slBase.defs.gDialogOptMgr.GetOption(Me, chkHideEmptyLines, False)
        ' The grouping defaults to months when no option is saved; curGroupBy is set before the
        ' radio button so the grid and graph use the loaded value.
        curGroupBy = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "Group", CInt(HistGroupByEnum.mois).ToString), HistGroupByEnum)
        Select Case curGroupBy
            Case HistGroupByEnum.mois
                rbMois.Checked = True
            Case HistGroupByEnum.jour
                rbJour.Checked = True
            Case HistGroupByEnum.sem
                rbSem.Checked = True
        End Select
    End Sub
End Class
