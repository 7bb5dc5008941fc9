' Windows form that compares turnover (C.A.) across three periods, either per store or, for one
' store, per month or per day, in a C1FlexGrid with evolution ratios between the periods. The
' parameterless ShowDialog opens the per-store view; the other overloads open drill-down views,
' which ZoomGrid opens from a double-clicked row. FillGrid builds empty rows with a Prepare*
' method, then runs one query per period: SavePeriode records that period's range before each
' DSStatCA.Fill, and the fill writes the period's amount columns. ComputeEvolution then derives
' the ratio columns, and ComputeTotal derives them again on the total row. typeReq, typePeriode,
' refYear, refMonth and idMag are set before the base ShowDialog runs and decide the layout, the
' queries and the labels.
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun.Utils
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slTools

Partial Public Class frmCAEvolution
    Inherits Syvoza.slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Column layout for the store and month views, one descriptor per colDef index (11 in all):
    ''' id, label, then amount and day count for P1, P2 and P3. The evolution columns follow P2 and
    ''' P3. The header texts repeat because row 0 carries the period titles above them.
    ''' </summary>
    Private myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) From {
        New cGridColDesc("Id", cGridColDesc.gridColType.colInteger, 1),
        New cGridColDesc("LABEL", cGridColDesc.gridColType.colString),
        New cGridColDesc("Montant", cGridColDesc.gridColType.colCurrency, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.colInteger, 2),
        New cGridColDesc("Montant", cGridColDesc.gridColType.colCurrency, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.colInteger, 2),
        New cGridColDesc("Evol. P1", cGridColDesc.gridColType.colPercent),
        New cGridColDesc("Montant", cGridColDesc.gridColType.colCurrency, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.colInteger, 2),
        New cGridColDesc("Evol. P1", cGridColDesc.gridColType.colPercent),
        New cGridColDesc("Evol. P2", cGridColDesc.gridColType.colPercent)
        }
    ''' <summary>
    ''' Same 11-column layout for the day views, except that the day columns hold text (weekday
    ''' names or formatted dates) instead of counts, so FindRow can match dates in them.
    ''' </summary>
    Private colListDay As List(Of cGridColDesc) = New List(Of cGridColDesc) From {
        New cGridColDesc("Id", cGridColDesc.gridColType.colInteger, 1),
        New cGridColDesc("Date", cGridColDesc.gridColType.colString),
        New cGridColDesc("Montant", cGridColDesc.gridColType.colCurrency, 2),
        New cGridColDesc("Jour", cGridColDesc.gridColType.colString),
        New cGridColDesc("Montant", cGridColDesc.gridColType.colCurrency, 2),
        New cGridColDesc("Jour", cGridColDesc.gridColType.colString),
        New cGridColDesc("Evol. P1", cGridColDesc.gridColType.colPercent),
        New cGridColDesc("Montant", cGridColDesc.gridColType.colCurrency, 2),
        New cGridColDesc("Jour", cGridColDesc.gridColType.colString),
        New cGridColDesc("Evol. P1", cGridColDesc.gridColType.colPercent),
        New cGridColDesc("Evol. P2", cGridColDesc.gridColType.colPercent)
        }

    ''' <summary>
    ''' OneYear compares three consecutive calendar years ending with the year in dtpAnnee (or
    ''' refYear). threePeriods compares the three ranges in udPeriode1 to udPeriode3.
    ''' </summary>
    Public Enum nbrPeriodEnum
        OneYear = 1
        threePeriods = 2
    End Enum
    ''' <summary>
    ''' Level of detail of the grid rows: one row per store, per month of the year, or per day.
    ''' </summary>
    Public Enum typeReqEnum
        magasin = 0
        mois = 1
        jour = 2
    End Enum
    ''' <summary>
    ''' Column indexes of fgResult. The fill code also uses the raw numbers: 2/3 for P1, 4/5/6 for
    ''' P2, 7 to 10 for P3. lastCol equals the column count.
    ''' </summary>
    Public Enum colDef
        idLabel = 0
        label = 1
        CA1 = 2
        NbJour1 = 3
        CA2 = 4
        NbJour2 = 5
        diffCA2_1 = 6
        CA3 = 7
        NbJour3 = 8
        diffCA3_1 = 9
        diffCA3_2 = 10
        lastCol = 11
    End Enum
    ''' <summary>
    ''' Both modes are written by ShowDialog overloads and by SetTypePeriode, and read by
    ''' SavePeriode, GetColTitle and PrepareDayGrid.
    ''' </summary>
    Private typePeriode As nbrPeriodEnum = nbrPeriodEnum.OneYear
    Private typeReq As typeReqEnum = typeReqEnum.magasin
    ''' <summary>
    ''' refYear and refMonth stay 0 in the per-store view and in the three-period drill-down. The
    ''' month view sets refYear, and the one-year day view sets both.
    ''' </summary>
    Private refYear As Integer
    Private refMonth As Integer
    ''' <summary>
    ''' Store whose data the drill-down views filter on. It is -1 in the per-store view, where no
    ''' filter applies.
    ''' </summary>
    Private idMag As Integer
    ''' <summary>
    ''' Maps a store id to its grid row index. PrepareMagGrid rebuilds it so that FillMagGrid can
    ''' place each query row in the right grid row.
    ''' </summary>
    Private hashMag As New Hashtable


    Public Sub New()

        ' Cet appel est requis par le concepteur
        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Width
        Me.canSaveRequest = False
        ' Two fixed rows: row 0 holds the merged period titles and row 1 the column headers.
        fixedRows = 2
        fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        HelpIndex = slBase.HelpPage.dtStat_EvolCA
        RequiredAccess = UserAccess.accDetail

    End Sub

    ''' <summary>
    ''' Top-level per-store view. It resets the drill-down state and shows the store selector and
    ''' the period choices.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        refYear = 0
        refMonth = 0
        idMag = -1
        Me.Text = "Evolution du chiffre d'affaire"
        typeReq = typeReqEnum.magasin
        ColList = myColList
        lblMag.Visible = False
        gbPeriode.Visible = True
        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' Month drill-down for one store over the years annee-2 to annee. Search controls are hidden
    ''' because PrepareGrid starts the search itself. dtpAnnee is set so that GetColTitle and
    ''' ZoomGrid see the same year.
    ''' </summary>
    Public Overloads Function ShowDialog(idMag As Integer, nomMag As String, annee As Integer) As DialogResult
        refYear = annee
        refMonth = 0
        Me.idMag = idMag
        Me.Text = "Evolution du chiffre d'affaire - Détail années " & annee - 2 & "-" & annee
        typeReq = typeReqEnum.mois
        ColList = myColList
        lblMag.Visible = True
        elemSel.Visible = False
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        dtpAnnee.Value = New DateTime(annee, 1, 1)
        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' Day drill-down for one month of one store across three years. refMonth decides the row count
    ''' in PrepareDayGrid and the month name in the titles.
    ''' </summary>
    Public Overloads Function ShowDialog(idMag As Integer, nomMag As String, mois As Integer, annee As Integer) As DialogResult
        refYear = annee
        refMonth = mois
        Me.idMag = idMag
        Me.Text = "Evolution du chiffre d'affaire - Détail " & MonthName(mois) & " " & annee - 2 & "-" & annee
        typeReq = typeReqEnum.jour
        ColList = colListDay
        lblMag.Visible = True
        elemSel.Visible = False
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        dtpAnnee.Value = New DateTime(annee, 1, 1)
        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' Day drill-down over three arbitrary ranges. The caller's ranges are copied into this form's
    ''' period controls, and typePeriode is forced to threePeriods so that PrepareDayGrid builds
    ''' date-labelled rows.
    ''' </summary>
    Public Overloads Function ShowDialog(idMag As Integer, nomMag As String, dr1 As ucDateRange, dr2 As ucDateRange, dr3 As ucDateRange) As DialogResult
        refYear = 0
        refMonth = 0
        Me.idMag = idMag
        Me.Text = "Evolution du chiffre d'affaire - Détail périodes"
        udPeriode1.StartDate(dr1.StartDate)
        udPeriode1.EndDate(dr1.EndDate)
        udPeriode2.StartDate(dr2.StartDate)
        udPeriode2.EndDate(dr2.EndDate)
        udPeriode3.StartDate(dr3.StartDate)
        udPeriode3.EndDate(dr3.EndDate)
        typeReq = typeReqEnum.jour
        typePeriode = nbrPeriodEnum.threePeriods
        ColList = colListDay
        lblMag.Visible = True
        elemSel.Visible = False
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        Return MyBase.ShowDialog()

    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        SetIcon(My.Resources.EvolCA_16)
    End Sub

    ''' <summary>
    ''' Sets the row-1 header of the label column for the current view. Row 0 is then made mergeable
    ''' and double height, because GetColTitle builds two-line titles.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        Select Case typeReq
            Case typeReqEnum.magasin
                fgResult(1, 1) = "Magasin"
            Case typeReqEnum.mois
                fgResult(1, 1) = "Mois"
            Case typeReqEnum.jour
                fgResult(1, 1) = "Jour"
        End Select

        With fgResult.Rows(0)
            .AllowMerging = True
            .Height = fgResult.Rows.DefaultSize * 2
            .TextAlign = TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
        End With

        ' In the per-store view the titles are shown before any search. In drill-down views
        ' FillGrid sets them during the search started just below.
        If typeReq = typeReqEnum.magasin Then
            SetHeaderText()
        End If

        ' Drill-down views have fixed parameters and no search button, so the search starts as
        ' soon as the grid is ready.
        If typeReq <> typeReqEnum.magasin Then
            MyBase.ProcessStartSearch()
        End If

        ' Redimensionnement des colonnes
        fgResult.AutoSizeCols()

    End Sub

    ''' <summary>
    ''' Writes the same title into every cell of each period's header range, so the merging enabled
    ''' on row 0 shows one title across P1 (columns 2-3), P2 (4-6) and P3 (7-10).
    ''' </summary>
    Private Sub SetHeaderText()
        Dim cr As CellRange

        cr = fgResult.GetCellRange(0, 2, 0, 3)
        cr.Data = "C.A. " & GetColTitle(0)
        cr = fgResult.GetCellRange(0, 4, 0, 6)
        cr.Data = "C.A. " & GetColTitle(1)
        cr = fgResult.GetCellRange(0, 7, 0, 10)
        cr.Data = "C.A. " & GetColTitle(2)

    End Sub

    ''' <summary>
    ''' Builds the two-line title of period colNumber (0 to 2). Any other value throws. In one-year
    ''' mode the year is dtpAnnee's year minus 2 plus colNumber, so with year Y, column 1 gives
    ''' "Période 2" then "Y-1", with the month name in front in day mode. In three-period mode the
    ''' title shows that control's range.
    ''' </summary>
    Private Function GetColTitle(colNumber As Integer) As String
        Dim sTitle As String
        Dim udr As ucDateRange = Nothing

        Select Case colNumber
            Case 0
                udr = udPeriode1
            Case 1
                udr = udPeriode2
            Case 2
                udr = udPeriode3
            Case Else
                Throw New cTools.SyvozaException("Valeur impossible: " & colNumber)
        End Select

        If typePeriode = nbrPeriodEnum.OneYear Then
            If typeReq = typeReqEnum.jour Then
                sTitle = "Période " & colNumber + 1 & ControlChars.NewLine & MonthName(refMonth) & " " & dtpAnnee.Value.Year - 2 + colNumber
            Else
                sTitle = "Période " & colNumber + 1 & ControlChars.NewLine & dtpAnnee.Value.Year - 2 + colNumber
            End If
        Else
            sTitle = "Période " & colNumber + 1 & ControlChars.NewLine & udr.StartDateStr & " au " & udr.EndDateStr
        End If

        Return sTitle

    End Function
    ''' <summary>
    ''' Writes the titles, builds the empty rows, selects the query view for the level of detail,
    ''' and fills the three periods. The row count from the Prepare* method is the result.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim rowNumber As Integer

        SetHeaderText()

        Select Case typeReq
            Case typeReqEnum.magasin
                rowNumber = PrepareMagGrid()
                dvStatCA.TableViewName = "StatCAMag"
                FillMagGrid()
            Case typeReqEnum.mois
                rowNumber = PrepareMonthGrid()
                dvStatCA.TableViewName = "StatCAMois"
                dvStatCA.Sort = ""
                FillDayMonthGrid()
            Case typeReqEnum.jour
                rowNumber = PrepareDayGrid()
                dvStatCA.TableViewName = "StatCAJour"
                ' Day results are sorted by date, the order in which FindRow meets them in the
                ' three-period case.
                dvStatCA.Sort = "date"
                FillDayMonthGrid()
        End Select

        Return rowNumber

    End Function
    ''' <summary>
    ''' Adds one row per selected store, with id in column 0 and name in column 1, and records each
    ''' row index in hashMag. Returns the number of stores.
    ''' </summary>
    Private Function PrepareMagGrid() As Integer
        Dim dv As C1.Data.C1DataView = gMagSelector.SelectedElemList
        Dim dr As C1.Data.C1DataRow
        Dim gr As Row
        Dim cr As CellRange

        hashMag.Clear()
        For i As Integer = 0 To dv.Count - 1
            dr = dv(i)
            gr = fgResult.Rows.Add
            gr.Item(0) = dr("id")
            gr.Item(1) = dr("raison_sociale")
            hashMag.Add(CInt(dr("id")), gr.Index)
        Next i
        ' Remplissage avec des zéros
        cr = fgResult.GetCellRange(fixedRows, 2, fgResult.Rows.Count - fixedRows + 1, 10)
        cr.Data = 0

        Return dv.Count

    End Function
    ''' <summary>
    ''' Runs one unfiltered query per period and copies each store's amount and day count into that
    ''' period's columns. hashMag from PrepareMagGrid gives the target row, so PrepareMagGrid must
    ''' run first. Ratios are computed once their periods are present: after P2, P2/P1, and after
    ''' P3, P3/P1 and P3/P2.
    ''' </summary>
    Private Sub FillMagGrid()
        Dim dr As C1.Data.C1DataRow
        Dim gr As Row

        For iPeriode As Integer = 0 To 2
            ' Sauvegarde de la période en cours
            SavePeriode(iPeriode)
            BeginDatabaseSearch()
            DSStatCA.Clear()
            DSStatCA.Fill(dvStatCA.TableViewName)
            EndDatabaseSearch()

            For i As Integer = 0 To dvStatCA.Count - 1
                ' Progress is passed as a fraction from 0 up to just under 1 of the rows of this
                ' period.
                StepProgressBar(i / dvStatCA.Count)
                dr = dvStatCA(i)
                gr = fgResult.Rows(CInt(hashMag(CInt(dr("id")))))
                Select Case iPeriode
                    Case 0
                        gr.Item(2) = dr("CA")
                        gr.Item(3) = dr("NbJour")
                    Case 1
                        gr.Item(4) = dr("CA")
                        gr.Item(5) = dr("NbJour")
                        ' Calcul de S/S-1
                        ComputeEvolution(gr, 6, 4, 2)
                    Case 2
                        gr.Item(7) = dr("CA")
                        gr.Item(8) = dr("NbJour")
                        ' Calcul de S/S-1
                        ComputeEvolution(gr, 9, 7, 2)
                        ' Calcul de S/S-2
                        ComputeEvolution(gr, 10, 7, 4)
                End Select
            Next i
        Next iPeriode

    End Sub
    ''' <summary>
    ''' Adds twelve rows with the month number in column 0, which FillDayMonthGrid matches against
    ''' the query's Periode field, and the month name in column 1. Returns 12.
    ''' </summary>
    Private Function PrepareMonthGrid() As Integer
        Dim gr As Row
        Dim cr As CellRange


        ' Remplissage des mois
        fgResult.Cols(1).Visible = True
        For mois As Integer = 1 To 12
            gr = fgResult.Rows.Add
            gr.Item(0) = mois
            gr.Item(1) = MonthName(mois)
        Next mois
        ' Remplissage avec des zéros
        cr = fgResult.GetCellRange(fixedRows, 2, fgResult.Rows.Count - fixedRows + 1, 10)
        cr.Data = 0
        Return 12

    End Function

    ''' <summary>
    ''' Builds the day rows and returns their count. In one-year mode, rows are days 1 to n of
    ''' refMonth. Columns 3, 5 and 8 get the weekday name of that day in years refYear-2, refYear-1
    ''' and refYear. Amount and ratio columns start at 0.
    ''' </summary>
    Private Function PrepareDayGrid() As Integer
        Dim gr As Row

        If typePeriode = nbrPeriodEnum.OneYear Then
            fgResult.Cols(1).Visible = True
            Dim nbr As Integer = DateTime.DaysInMonth(refYear, refMonth)
            ' February always gets 29 rows so that a leap year among the three fits. For a year
            ' without 29 February, New DateTime throws and the empty Catch leaves that weekday
            ' cell blank.
            If refMonth = 2 Then nbr = 29
            For jour As Integer = 1 To nbr
                gr = fgResult.Rows.Add
                gr.Item(0) = jour
                gr.Item(1) = jour
                gr.Item(colDef.CA1) = 0
                gr.Item(colDef.CA2) = 0
                gr.Item(colDef.CA3) = 0
                gr.Item(colDef.diffCA2_1) = 0
                gr.Item(colDef.diffCA3_1) = 0
                gr.Item(colDef.diffCA3_2) = 0
                Try
                    gr.Item(colDef.NbJour3) = WeekdayName(Weekday(New DateTime(refYear, refMonth, jour), Microsoft.VisualBasic.FirstDayOfWeek.Monday), True, Microsoft.VisualBasic.FirstDayOfWeek.Monday)
                Catch ex As Exception

                End Try
                Try
                    gr.Item(colDef.NbJour2) = WeekdayName(Weekday(New DateTime(refYear - 1, refMonth, jour), Microsoft.VisualBasic.FirstDayOfWeek.Monday), True, Microsoft.VisualBasic.FirstDayOfWeek.Monday)
                Catch ex As Exception

                End Try
                Try
                    gr.Item(colDef.NbJour1) = WeekdayName(Weekday(New DateTime(refYear - 2, refMonth, jour), Microsoft.VisualBasic.FirstDayOfWeek.Monday), True, Microsoft.VisualBasic.FirstDayOfWeek.Monday)
                Catch ex As Exception

                End Try
            Next jour
            Return nbr
        Else
            ' Cas de 3 périodes arbitraires
            fgResult.Cols(1).Visible = False
            ' On remplira 1 ligne par jour jusqu'à la plus longue période
            Dim n1 As Integer = udPeriode1.EndDate.Subtract(udPeriode1.StartDate).Days
            Dim n2 As Integer = udPeriode2.EndDate.Subtract(udPeriode2.StartDate).Days
            Dim n3 As Integer = udPeriode3.EndDate.Subtract(udPeriode3.StartDate).Days
            Dim nMax As Integer = Math.Max(n1, Math.Max(n2, n3)) + 1
            For iDay As Integer = 1 To nMax
                gr = fgResult.Rows.Add
            Next iDay
            ' Remplissage des libellés des jours
            For i As Integer = 0 To udPeriode1.EndDate.Subtract(udPeriode1.StartDate).Days
                ' This date format must match the one FillDayMonthGrid uses to find the row of a
                ' query result.
                fgResult(i + fixedRows, 3) = udPeriode1.StartDate.AddDays(i).ToString("ddd dd/MM/yyyy")
            Next i
            For i As Integer = 0 To udPeriode2.EndDate.Subtract(udPeriode2.StartDate).Days
                fgResult(i + fixedRows, 5) = udPeriode2.StartDate.AddDays(i).ToString("ddd dd/MM/yyyy")
            Next i
            For i As Integer = 0 To udPeriode3.EndDate.Subtract(udPeriode3.StartDate).Days
                fgResult(i + fixedRows, 8) = udPeriode3.StartDate.AddDays(i).ToString("ddd dd/MM/yyyy")
            Next i
            Return nMax
        End If
    End Function

    ''' <summary>
    ''' Runs one query per period filtered on idMag and writes CA into the period's amount column
    ''' (colTreso). colLib is the period's day column: in the month view it receives NbJour. In the
    ''' three-period day view it holds the dates that locate the row. Ratio columns are computed as
    ''' in FillMagGrid.
    ''' </summary>
    Private Sub FillDayMonthGrid()
        Dim dr As C1.Data.C1DataRow
        Dim gr As Row
        Dim iPeriode As Integer
        Dim rowNumber As Integer
        Dim libPeriode As String
        Dim colLib As Integer
        Dim colTreso As Integer

        For ip As Integer = 0 To 2
            SavePeriode(ip)
            Select Case ip
                Case 0
                    colLib = 3
                    colTreso = 2
                Case 1
                    colLib = 5
                    colTreso = 4
                Case 2
                    colLib = 8
                    colTreso = 7
            End Select
            BeginDatabaseSearch()
            DSStatCA.Clear()
            Dim fc As New C1.Data.FilterConditions
            fc.Add(New C1.Data.FilterCondition(DSStatCA, dvStatCA.TableViewName, "idMag=" & idMag))
            DSStatCA.Fill(fc, dvStatCA.TableViewName)
            EndDatabaseSearch()
            For i As Integer = 0 To dvStatCA.Count - 1
                dr = dvStatCA(i)
                If typeReq = typeReqEnum.jour AndAlso typePeriode = nbrPeriodEnum.threePeriods Then
                    libPeriode = CDate(dr("date")).ToString("ddd dd/MM/yyyy")
                    ' Three-period day view: the row is found by the formatted result date in this
                    ' period's own date column, since the same row holds different dates in each
                    ' period.
                    rowNumber = fgResult.FindRow(libPeriode, fixedRows, colLib, True, True, False)
                Else
                    ' Other views: the query's Periode value (month or day number) is matched as
                    ' text against column 0.
                    iPeriode = CInt(dr("Periode"))
                    rowNumber = fgResult.FindRow(CStr(iPeriode), fixedRows, 0, True, True, False)
                End If

                gr = fgResult.Rows(rowNumber)
                gr.Item(colTreso) = dr("CA")
                If typeReq = typeReqEnum.mois Then gr.Item(colLib) = dr("NbJour")
                If ip = 1 Then
                    ' Calcul de S/S-1
                    ComputeEvolution(gr, 6, 4, 2)
                ElseIf ip = 2 Then
                    ' Calcul de S/S-1
                    ComputeEvolution(gr, 9, 7, 2)
                    ' Calcul de S/S-2
                    ComputeEvolution(gr, 10, 7, 4)
                End If
            Next i
        Next ip
    End Sub

    ''' <summary>
    ''' After the base class fills the total row, its ratios are recomputed from the total amounts,
    ''' so each total ratio compares total to total rather than combining per-row ratios.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(clearGrid As Boolean)
        Dim gr As Row

        MyBase.ComputeTotal(clearGrid)

        gr = fgResult.Rows(totalRow)
        ' Calcul de S/S-1
        ComputeEvolution(gr, 6, 4, 2)
        ' Calcul de S/S-1
        ComputeEvolution(gr, 9, 7, 2)
        ' Calcul de S/S-2
        ComputeEvolution(gr, 10, 7, 4)

    End Sub

    ''' <summary>
    ''' Stores numerator/denominator - 1 in colDiff, or 0 when the denominator is 0. Example: P2 =
    ''' 110 and P1 = 100 give 0.10, a 10 % rise. The columns must already hold numeric values, which
    ''' the Prepare* methods ensure by setting them to 0.
    ''' </summary>
    Private Sub ComputeEvolution(gridRow As Row, colDiff As Integer, colNumerateur As Integer, colDenominateur As Integer)
        gridRow.Item(colDiff) = If(CDbl(gridRow.Item(colDenominateur)) <> 0, (CDbl(gridRow.Item(colNumerateur)) / CDbl(gridRow.Item(colDenominateur))) - 1, 0.0)

    End Sub


    ''' <summary>
    ''' Records the date range of period numPeriode (0 to 2); the fill methods call it just before
    ''' each DSStatCA.Fill. In one-year modes, period n covers the year of the reference minus 2
    ''' plus n. With reference Y, period 0 is Y-2 and period 2 is Y. In three-period modes the
    ''' period control stores its own range.
    ''' </summary>
    Private Sub SavePeriode(numPeriode As Integer)

        Select Case typeReq
            Case typeReqEnum.magasin
                ' Année en cours -2, -1, 0
                Select Case typePeriode
                    Case nbrPeriodEnum.OneYear
                        Dim dt As New DateTime(dtpAnnee.Value.AddYears(numPeriode - 2).Year, 1, 1)
                        StoreDateRange(dt, New DateTime(dtpAnnee.Value.AddYears(numPeriode - 2).Year, 12, 31))
                    Case nbrPeriodEnum.threePeriods
                        ' Les sauvegardes se font via les contrôles de requêtes
                        Select Case numPeriode
                            Case 0
                                udPeriode1.Store()
                            Case 1
                                udPeriode2.Store()
                            Case 2
                                udPeriode3.Store()
                        End Select
                End Select
            Case typeReqEnum.mois
                StoreDateRange(New DateTime(refYear + numPeriode - 2, 1, 1), New DateTime(refYear + numPeriode - 2, 12, 31))
            Case typeReqEnum.jour
                ' Année en cours -2, -1, 0
                Select Case typePeriode
                    Case nbrPeriodEnum.OneYear
                        ' Whole month refMonth of that year. DaysInMonth gives the year's own end
                        ' of February.
                        StoreDateRange(New DateTime(refYear + numPeriode - 2, refMonth, 1), _
                                       New DateTime(refYear + numPeriode - 2, refMonth, DateTime.DaysInMonth(refYear + numPeriode - 2, refMonth)))
                    Case nbrPeriodEnum.threePeriods
                        ' Les sauvegardes se font via les contrôles de requêtes
                        Select Case numPeriode
                            Case 0
                                udPeriode1.Store()
                            Case 1
                                udPeriode2.Store()
                            Case 2
                                udPeriode3.Store()
                        End Select
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Drill-down from a double-clicked row. A store row opens the month view for that year, or in
    ''' three-period mode the day view over the same three ranges. A month row opens the day view of
    ''' that month, with the month number from column 0. Day rows open nothing.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)

        Select Case typeReq
            Case typeReqEnum.magasin
                Using newFrm As New frmCAEvolution
                    If typePeriode = nbrPeriodEnum.OneYear Then
                        newFrm.ShowDialog(CInt(gridRow.Item(0)), CStr(gridRow.Item(1)), Me.dtpAnnee.Value.Year)
                    Else
                        newFrm.ShowDialog(CInt(gridRow.Item(0)), CStr(gridRow.Item(1)), udPeriode1, udPeriode2, udPeriode3)
                    End If
                End Using
            Case typeReqEnum.mois
                Using newFrm As New frmCAEvolution
                    newFrm.ShowDialog(idMag, Me.lblMag.Text, CInt(gridRow.Item(0)), Me.dtpAnnee.Value.Year)
                End Using
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Report header: the form title, plus the selection title when only some stores are chosen, or
    ''' plus the store name in drill-down views.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Dim textReport As String

        If typeReq = typeReqEnum.magasin Then
            ' Edition du rapport
            If gMagSelector.AllElemSelected Then
                textReport = Me.Text
            Else
                textReport = Me.Text & ControlChars.NewLine & gMagSelector.Title
            End If
        Else
            textReport = Me.Text & ControlChars.NewLine & lblMag.Text
        End If

        Return textReport

    End Function
    ''' <summary>
    ''' Copies the data rows into three series, one per period, labelled with column 1. The ratio
    ''' columns become percent strings as hidden graph data: 0.1234 becomes "12.34 %". The graph
    ''' title adds the totals and total evolutions from the total row.
    ''' </summary>
    Protected Overrides Sub PrintGraph(Optional fileName As String = Nothing)
        Dim gr As Row
        Dim labelArray(dataRows - 1) As String
        Dim montantArray(dataRows - 1) As Double
        Dim labelArray2(dataRows - 1) As String
        Dim montantArray2(dataRows - 1) As Double
        Dim labelArray3(dataRows - 1) As String
        Dim montantArray3(dataRows - 1) As Double
        Dim percentArray(dataRows - 1) As String
        Dim percentArray2(dataRows - 1) As String
        Dim percentArray3(dataRows - 1) As String

        ' Remplissage des données
        For i As Integer = 0 To dataRows - 1
            gr = fgResult.Rows(i + firstDataRow)
            labelArray(i) = CStr(gr(colDef.label))
            montantArray(i) = CDbl(gr(colDef.CA1))

            labelArray2(i) = CStr(gr(colDef.label))
            montantArray2(i) = CDbl(gr(colDef.CA2))

            labelArray3(i) = CStr(gr(colDef.label))
            montantArray3(i) = CDbl(gr(colDef.CA3))
            percentArray(i) = Math.Round((CDbl(gr(colDef.diffCA2_1)) * 100), 2).ToString() & " %"
            percentArray2(i) = Math.Round((CDbl(gr(colDef.diffCA3_1)) * 100), 2).ToString() & " %"
            percentArray3(i) = Math.Round((CDbl(gr(colDef.diffCA3_2)) * 100), 2).ToString() & " %"
        Next i
        Using newFrm As New slCommun.frmGraph
            newFrm.SetData(labelArray, montantArray, "c", 0)
            newFrm.SetData(labelArray2, montantArray2, 1)
            newFrm.SetData(labelArray3, montantArray3, 2)
            If typeReq = typeReqEnum.magasin Then
                newFrm.SetAxesText("Magasin", "Montant")
            Else
                newFrm.SetAxesText("Mois", "Montant")
            End If
            newFrm.AddHiddenData("Evolution P2/P1", percentArray, "Evolution P3/P1", percentArray2, "Evolution P3/P2", percentArray3)
            ' Rotation des labels de l'axe des X
            newFrm.RotateAxisX()
            Dim legendTitle() As String = {GetColTitle(0), GetColTitle(1), GetColTitle(2)}
            newFrm.SetLegendText(legendTitle)
            newFrm.ShowLegend()

            ' Titre du graphique
            Dim Titre As String = Me.Text
            ' Edition du rapport
            If typeReq = typeReqEnum.magasin Then
                If Not gMagSelector.AllElemSelected Then Titre &= ControlChars.NewLine & gMagSelector.Title
            Else
                Titre &= ControlChars.NewLine & lblMag.Text
            End If

            ' Ajout des totaux
            gr = fgResult.Rows(totalRow)
            Titre &= ControlChars.NewLine & String.Format("Totaux    : P1={0:C}, P2={1:C}, P3={2:C}", gr.Item(colDef.CA1), gr.Item(colDef.CA2), gr.Item(colDef.CA3))
            ' Ajout des évolutions
            Titre &= ControlChars.NewLine & String.Format("Evolutions: P2/P1={0:P}, P3/P1={1:P}, P3/P2={2:P}", gr.Item(colDef.diffCA2_1), gr.Item(colDef.diffCA3_1), gr.Item(colDef.diffCA3_2))

            newFrm.SetTitle(Titre)
            newFrm.SetGrid(fgResult)
            newFrm.ShowDialog(fileName)

        End Using
    End Sub

    ''' <summary>
    ''' The graph button stays disabled in day views, which also blocks the F6 shortcut, since that
    ''' checks btGraph.Enabled.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)

        If typeReq <> typeReqEnum.jour Then btGraph.Enabled() = enable

    End Sub

    ''' <summary>
    ''' Switches between the year picker and the three range controls. Results from the other mode
    ''' no longer match, so the action buttons are disabled until the next search.
    ''' </summary>
    Private Sub SetTypePeriode()
        If rbAnnee.Checked Then
            udPeriode1.Enabled = False
            udPeriode2.Enabled = False
            udPeriode3.Enabled = False
            dtpAnnee.Enabled = True
            typePeriode = nbrPeriodEnum.OneYear
        Else
            dtpAnnee.Enabled = False
            udPeriode1.Enabled = True
            udPeriode2.Enabled = True
            udPeriode3.Enabled = True
            typePeriode = nbrPeriodEnum.threePeriods
        End If

        ' Désactivation du bouton de recherche tant qu'on n'a pas recherché
        EnableActionButtons(False)

    End Sub

    Private Sub rbAnnee_CheckedChanged(sender As Object, e As EventArgs) Handles rbAnnee.CheckedChanged
        ' Sélectionner la bonne option
        SetTypePeriode()
    End Sub

    Private Sub rbPeriodes_CheckedChanged(sender As Object, e As EventArgs) Handles rbPeriodes.CheckedChanged
        ' Sélectionner la bonne option
        SetTypePeriode()
    End Sub

    Private Sub btGraph_Click(sender As System.Object, e As System.EventArgs) Handles btGraph.Click
        PrintGraph()

    End Sub

    Private Sub frmCAEvolution_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F6 Then

            If btGraph.Enabled Then
                PrintGraph()
            End If

        End If

    End Sub

    Private Sub dtpAnnee_ValueChanged(sender As Object, e As EventArgs) Handles dtpAnnee.ValueChanged
        ' Désactivation du bouton de recherche tant qu'on n'a pas recherché
        EnableActionButtons(False)
    End Sub

    Private Sub udPeriode1_ValueChanged(sender As Object, e As EventArgs) Handles udPeriode1.ValueChanged
        ' Désactivation du bouton de recherche tant qu'on n'a pas recherché
        EnableActionButtons(False)
    End Sub

    Private Sub udPeriode2_ValueChanged(sender As Object, e As EventArgs) Handles udPeriode2.ValueChanged
        ' Désactivation du bouton de recherche tant qu'on n'a pas recherché
        EnableActionButtons(False)
    End Sub

    Private Sub udPeriode3_ValueChanged(sender As Object, e As EventArgs) Handles udPeriode3.ValueChanged
        ' Désactivation du bouton de recherche tant qu'on n'a pas recherché
        EnableActionButtons(False)
    End Sub


    ''' <summary>
    ''' Only the per-store view and three-period views save the three ranges, under keys du1/au1 to
    ''' du3/au3. The one-year drill-downs leave the saved values untouched.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        If typeReq = typeReqEnum.magasin Or typePeriode = nbrPeriodEnum.threePeriods Then
            ' Année en cours -2, -1, 0
            gDialogOptMgr.SetOption(Me, "du1", udPeriode1.StartDateStr)
            gDialogOptMgr.SetOption(Me, "au1", udPeriode1.EndDateStr)
            gDialogOptMgr.SetOption(Me, "du2", udPeriode2.StartDateStr)
            gDialogOptMgr.SetOption(Me, "au2", udPeriode2.EndDateStr)
            gDialogOptMgr.SetOption(Me, "du3", udPeriode3.StartDateStr)
            gDialogOptMgr.SetOption(Me, "au3", udPeriode3.EndDateStr)
        End If
    End Sub

    ''' <summary>
    ''' Restores the same six dates. A missing key falls back to today's date, as a short date
    ''' string that CDate parses back with the current culture.
    ''' </summary>
    Protected Overrides Sub LoadDialogOptions()
        If typeReq = typeReqEnum.magasin Or typePeriode = nbrPeriodEnum.threePeriods Then
            ' Année en cours -2, -1, 0
            udPeriode1.StartDate(CDate(gDialogOptMgr.GetOption(Me, "du1", DateTime.Now.ToShortDateString)))
            udPeriode1.EndDate(CDate(gDialogOptMgr.GetOption(Me, "au1", DateTime.Now.ToShortDateString)))
            udPeriode2.StartDate(CDate(gDialogOptMgr.GetOption(Me, "du2", DateTime.Now.ToShortDateString)))
            udPeriode2.EndDate(CDate(gDialogOptMgr.GetOption(Me, "au2", DateTime.Now.ToShortDateString)))
            udPeriode3.StartDate(CDate(gDialogOptMgr.GetOption(Me, "du3", DateTime.Now.ToShortDateString)))
            udPeriode3.EndDate(CDate(gDialogOptMgr.GetOption(Me, "au3", DateTime.Now.ToShortDateString)))
        End If

    End Sub


End Class
