' Compares passages and ventes over three periods in one grid. For each period it derives the
' transformation rate, ventes divided by passages, and the relative change of passages and of that
' rate between periods. The ShowDialog overload chosen sets the level shown: one row per selected
' store, twelve month rows for one store, or day rows for one store. Day rows cover either one
' month over three consecutive years or three arbitrary date ranges. FillGrid prepares the rows
' for the level, then for each period in turn stores its date range with SavePeriode, refills
' DSStatPassage through the matching table view and writes the values into that period's column
' block. Zooming on a row opens a new instance of the form one level down.
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid
Imports C1.Data

Public Class frmPassageEvolution
    Inherits frmBaseRech

#Region "Données privées"
    ''' <summary>
    ''' Column layout for the store and month levels, indexed by colDef: period 1 in columns 2-5,
    ''' then period 2 in 6-9 with its two evolutions against period 1 in 10-11, then period 3 in
    ''' 12-15 with four evolutions against periods 1 and 2 in 16-19; the 20 entries match colDef up
    ''' to lastCol.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc)(New cGridColDesc() {New cGridColDesc("Id", cGridColDesc.gridColType.numerique, 1), _
                    New cGridColDesc("LABEL", cGridColDesc.gridColType.text), _
                    New cGridColDesc("Passages", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Ventes", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Transform.", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Nb. jours", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Passages", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Ventes", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Transform.", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Nb. jours", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Evol. P1", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Evol. R1", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Passages", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Ventes", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Transform.", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Nb. jours", cGridColDesc.gridColType.numerique, 2), _
                    New cGridColDesc("Evol. P1", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Evol. P2", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Evol. R1", cGridColDesc.gridColType.percent), _
                    New cGridColDesc("Evol. R2", cGridColDesc.gridColType.percent)})
    ''' <summary>
    ''' Same layout for the day level, except that the fourth column of each period block is text
    ''' holding a weekday name or a formatted date, which FillDayMonthGrid searches to place rows in
    ''' three-period mode.
    ''' </summary>
    Private colListDay As New List(Of cGridColDesc)(New cGridColDesc() {New cGridColDesc("Id", cGridColDesc.gridColType.numerique, 1), _
               New cGridColDesc("Date", cGridColDesc.gridColType.text), _
               New cGridColDesc("Passages", cGridColDesc.gridColType.numerique, 2), _
               New cGridColDesc("Ventes", cGridColDesc.gridColType.numerique, 2), _
               New cGridColDesc("Transform.", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Jour", cGridColDesc.gridColType.text), _
               New cGridColDesc("Passages", cGridColDesc.gridColType.numerique, 2), _
               New cGridColDesc("Ventes", cGridColDesc.gridColType.numerique, 2), _
               New cGridColDesc("Transform.", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Jour", cGridColDesc.gridColType.text), _
               New cGridColDesc("Evol. P1", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Evol. R1", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Passages", cGridColDesc.gridColType.numerique, 2), _
               New cGridColDesc("Ventes", cGridColDesc.gridColType.numerique, 2), _
               New cGridColDesc("Transform.", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Jour", cGridColDesc.gridColType.text), _
               New cGridColDesc("Evol. P1", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Evol. P2", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Evol. R1", cGridColDesc.gridColType.percent), _
               New cGridColDesc("Evol. R2", cGridColDesc.gridColType.percent)})


    ''' <summary>
    ''' Only the date-range ShowDialog overload and the radio buttons switch this to threePeriods,
    ''' so forms opened with the year or month overloads rely on this initial value.
    ''' </summary>
    Private typePeriode As nbrPeriodEnum = nbrPeriodEnum.OneYear
    Private typeReq As typeReqEnum = typeReqEnum.magasin
    ''' <summary>
    ''' Year and month the detail levels are centred on: period 3 is refYear and periods 1 and 2 are
    ''' the two years before it. Zero at the store level, where dtpAnnee gives the years instead.
    ''' </summary>
    Private refYear As Integer
    Private refMonth As Integer
    ''' <summary>
    ''' Store shown by the detail levels and used in their query filter; -1 at the store level,
    ''' which filters by the selected store list instead.
    ''' </summary>
    Private idMag As Integer
    ''' <summary>
    ''' Maps a store id to the grid row index PrepareMagGrid gave it, so FillMagGrid can place each
    ''' period's result row without searching; cleared and rebuilt on every fill.
    ''' </summary>
    Private hashMag As New Hashtable
#End Region

#Region "Types et enumeration publics"
    ''' <summary>
    ''' Grid column indexes; the order must stay in step with myColList and colListDay, since the
    ''' fill routines address the same columns both through these names and by raw numbers.
    ''' </summary>
    Public Enum colDef
        idLabel
        label
        Passages1
        Ventes1
        Realisation1
        NbJour1
        Passages2
        Ventes2
        Realisation2
        NbJour2
        diffPass2_1
        diffReal2_1
        Passages3
        Ventes3
        Realisation3
        NbJour3
        diffPass3_1
        diffPass3_2
        diffReal3_1
        diffReal3_2
        lastCol
    End Enum


    Public Enum nbrPeriodEnum
        OneYear = 1
        threePeriods
    End Enum

    ''' <summary>
    ''' Level of detail: each value selects which rows are built, which table view is queried and
    ''' how result rows are matched to grid rows.
    ''' </summary>
    Public Enum typeReqEnum
        magasin = 0
        mois
        jour
    End Enum
#End Region

#Region "Contructeurs"
    Public Sub New()
        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        canSaveRequest = False
        ' Row 0 carries the merged period titles and row 1 the column captions, so data starts at
        ' row 2.
        fixedRows = 2
        ' hashMag stores row indexes, which would point at the wrong rows once the grid was
        ' re-sorted.
        fgAllowSorting = AllowSortingEnum.None
        RequiredAccess = UserAccess.full
    End Sub
#End Region

#Region "Surcharges de ShowDialog"

    ''' <summary>
    ''' Store level: the user picks stores and periods and starts the search; refYear, refMonth and
    ''' idMag are reset so no detail state is used.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        refYear = 0
        refMonth = 0
        idMag = -1
        Me.Text = "Evolution des passages"
        typeReq = typeReqEnum.magasin
        ColList = myColList
        lblMag.Visible = False
        gbPeriode.Visible = True
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Month level for one store: period 3 is the given year and periods 1 and 2 the two years
    ''' before, as the title shows. The period controls and search button are hidden because
    ''' PrepareGrid starts the search itself; dtpAnnee is set so that titles and zooming use the
    ''' same year.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal idMag As Integer, ByVal nomMag As String, ByVal annee As Integer) As DialogResult
        refYear = annee
        refMonth = 0
        Me.idMag = idMag
        Me.Text = "Evolution des passages - Détail années " & annee - 2 & "-" & annee
        typeReq = typeReqEnum.mois
        ColList = myColList
        lblMag.Visible = True
        elemSel.Visible = False
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        dtpAnnee.Value = New Date(annee, 1, 1)
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Day level within one month, using the same three-year scheme with refMonth fixing the month;
    ''' colListDay makes the fourth column of each block hold weekday names.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal idMag As Integer, ByVal nomMag As String, ByVal mois As Integer, ByVal annee As Integer) As DialogResult
        refYear = annee
        refMonth = mois
        Me.idMag = idMag
        Me.Text = "Evolution des passages - Détail " & MonthName(mois) & " " & annee - 2 & "-" & annee
        typeReq = typeReqEnum.jour
        ColList = colListDay
        lblMag.Visible = True
        elemSel.Visible = False
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        dtpAnnee.Value = New Date(annee, 1, 1)
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Day level over three arbitrary ranges: the caller's ranges are copied into this form's own
    ''' period controls, which SavePeriode, PrepareDayGrid and GetColTitle then read.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal idMag As Integer, ByVal nomMag As String, _
                                            ByVal dr1 As ucDateRange, ByVal dr2 As ucDateRange, ByVal dr3 As ucDateRange) As DialogResult
        refYear = 0
        refMonth = 0
        Me.idMag = idMag
        Me.Text = "Evolution des passages - Détail périodes"
        udPeriode1.StartDate(dr1.StartDate())
        udPeriode1.EndDate(dr1.EndDate())
        udPeriode2.StartDate(dr2.StartDate())
        udPeriode2.EndDate(dr2.EndDate())
        udPeriode3.StartDate(dr3.StartDate())
        udPeriode3.EndDate(dr3.EndDate())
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
#End Region


    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()

        SetIcon(My.Resources.EvolCA_16)
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        ' The caption of column 1 names what a row stands for at this level.
        Select Case typeReq
            Case typeReqEnum.magasin
                fgResult(1, 1) = "Magasin"
            Case typeReqEnum.mois
                fgResult(1, 1) = "Mois"
            Case typeReqEnum.jour
                fgResult(1, 1) = "Jour"
        End Select
        ' Merging lets SetHeaderText spread each title across its column block, and the double
        ' height leaves room for the two-line titles built by GetColTitle.
        With fgResult.Rows(0)
            .AllowMerging = True
            .Height = fgResult.Rows.DefaultSize * 2
            .TextAlign = TextAlignEnum.CenterCenter
            .Style.Font = New System.Drawing.Font(.Style.Font, Drawing.FontStyle.Bold)
        End With

        If typeReq = typeReqEnum.magasin Then
            SetHeaderText()
        End If
        ' Detail levels have no search button, so the search starts as soon as the grid is
        ' prepared; FillGrid writes their period titles.
        If typeReq <> typeReqEnum.magasin Then

            ProcessStartSearch()

        End If
        fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Titles span columns 2-5, 6-11 and 12-19, so each title also covers the evolution columns
    ''' that compare that period with earlier ones.
    ''' </summary>
    Private Sub SetHeaderText()
        Dim rg As CellRange = fgResult.GetCellRange(0, 2, 0, 5)
        rg.Data = GetColTitle(0)
        rg = fgResult.GetCellRange(0, 6, 0, 11)
        rg.Data = GetColTitle(1)
        rg = fgResult.GetCellRange(0, 12, 0, 19)
        rg.Data = GetColTitle(2)
    End Sub

    ''' <summary>
    ''' Builds the two-line title of a period; colNumber 0 to 2 stands for periods 1 to 3, and any
    ''' other value raises an exception. In one-year mode the year is dtpAnnee's year minus 2 plus
    ''' colNumber, so colNumber 0 gives two years before the selected year, with the month name in
    ''' front at the day level. In three-period mode the title shows the start and end of that
    ''' range. The titles also serve as graph legends.
    ''' </summary>
    Private Function GetColTitle(ByVal colNumber As Integer) As String
        Dim ret As String
        Dim dr As ucDateRange = Nothing

        Select Case colNumber
            Case 0
                dr = udPeriode1
            Case 1
                dr = udPeriode2
            Case 2
                dr = udPeriode3
            Case Else
                Throw New cTools.SyvozaException("Valeur impossible: " & colNumber)
        End Select
        If typePeriode = nbrPeriodEnum.OneYear Then
            If typeReq = typeReqEnum.jour Then
                ret = ("Période " & colNumber + 1 & vbCrLf & MonthName(refMonth) & " " & dtpAnnee.Value.Year - 2 + colNumber)
            Else
                ret = ("Période " & colNumber + 1 & vbCrLf & dtpAnnee.Value.Year - 2 + colNumber)
            End If
        Else
            ret = ("Période " & colNumber + 1 & vbCrLf & dr.StartDateStr & " au " & dr.EndDateStr)
        End If

        Return ret
    End Function

#Region "Remplissage de la grille"

    ''' <summary>
    ''' Returns the number of rows prepared, not the number of result rows read. Each branch sets
    ''' TableViewName before its fill routine, because the fill routines pass that name both to the
    ''' filter conditions and to DSStatPassage.Fill.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        SetHeaderText()

        Select Case typeReq
            Case typeReqEnum.magasin
                FillGrid = PrepareMagGrid()

                dvStatPassage.TableViewName = "StatPassageMag"

                FillMagGrid()
            Case typeReqEnum.mois

                FillGrid = PrepareMonthGrid()

                dvStatPassage.TableViewName = "StatPassageMois"
                dvStatPassage.Sort = ""

                FillDayMonthGrid()
            Case typeReqEnum.jour

                FillGrid = PrepareDayGrid()

                dvStatPassage.TableViewName = "StatPassageJour"
                dvStatPassage.Sort = "date"

                FillDayMonthGrid()
        End Select

    End Function

    ''' <summary>
    ''' Adds one row per store selected in gMagSelector, with the id in column 0 and the name in
    ''' column 1, and records id to row index in hashMag; Hashtable.Add throws if the same id comes
    ''' twice.
    ''' </summary>
    Private Function PrepareMagGrid() As Integer
        Dim dvMag As C1DataView = gMagSelector.SelectedElemList
        Dim dr As C1DataRow
        Dim r As Row, rg As CellRange

        hashMag.Clear()
        For i As Integer = 0 To dvMag.Count - 1
            dr = dvMag(i)
            r = fgResult.Rows.Add()
            r(0) = dr.Item("id")
            r(1) = dr.Item("raison_sociale")
            hashMag.Add(CInt(dr.Item("id")), r.Index)
        Next

        ' Zeroes every data cell so a store with no result in a period shows 0. The last row is
        ' Rows.Count - fixedRows + 1, which with two fixed rows is the final row: 2 fixed rows
        ' plus 5 stores give 7 rows and the range covers rows 2 to 6.
        rg = fgResult.GetCellRange(fixedRows, 2, fgResult.Rows.Count - fixedRows + 1, 19)
        rg.Data = 0

        PrepareMagGrid = dvMag.Count
    End Function

    ''' <summary>
    ''' Runs one query per period, in order 0 to 2, restricted to the current poste and to the ids
    ''' listed in filterMag for the current user id; each result row is placed through hashMag. The
    ''' order matters: the evolutions written during the passes for periods 2 and 3 divide by
    ''' columns filled in earlier passes. A store missing from a later period keeps its zeroed
    ''' values and evolutions.
    ''' </summary>
    Private Sub FillMagGrid()
        Dim dr As C1DataRow
        Dim r As Row

        For periode As Integer = 0 To 2
            SavePeriode(periode)
            BeginDatabaseSearch()
            DSStatPassage.Clear()
            Dim fc As New FilterConditions
            fc.Add(New FilterCondition(DSStatPassage, dvStatPassage.TableViewName, "idPoste=" & MyPoste.PosteId))
            fc.Add(New FilterCondition(DSStatPassage, dvStatPassage.TableViewName, "id in (select id from filterMag where uid=" & gDBConfigMgr.userId & ")"))
            DSStatPassage.Fill(fc, dvStatPassage.TableViewName)
            EndDatabaseSearch()

            For i As Integer = 0 To dvStatPassage.Count - 1
                StepProgressBar(i / dvStatPassage.Count)
                dr = dvStatPassage.Item(i)

                r = fgResult.Rows(CInt(hashMag(CInt(dr.Item("id")))))
                Select Case periode
                    Case 0
                        r(2) = dr.Item("passages")
                        r(3) = dr.Item("ventes")

                        ' Transformation rate is ventes over passages, set to 0 when there are no
                        ' passages: 30 ventes over 120 passages give 0.25, shown as a percentage.
                        If CInt(dr.Item("passages")) = 0 Then
                            r(4) = 0
                        Else
                            r(4) = CInt(dr.Item("ventes")) / CInt(dr.Item("passages"))
                        End If

                        r(5) = dr.Item("NbJour")
                    Case 1
                        r(6) = dr.Item("passages")
                        r(7) = dr.Item("ventes")

                        If CInt(dr.Item("passages")) = 0 Then
                            r(8) = 0
                        Else
                            r(8) = CInt(dr.Item("ventes")) / CInt(dr.Item("passages"))
                        End If

                        r(9) = dr.Item("NbJour")

                        ' Evolutions against period 1 can be computed here because period 1 was
                        ' written during the previous pass.
                        ComputeEvolution(r, colDef.diffReal2_1, colDef.Realisation2, colDef.Realisation1)
                        ComputeEvolution(r, colDef.diffPass2_1, colDef.Passages2, colDef.Passages1)
                    Case 2
                        r(12) = dr.Item("passages")
                        r(13) = dr.Item("ventes")

                        If CInt(dr.Item("passages")) = 0 Then
                            r(14) = 0
                        Else
                            r(14) = CInt(dr.Item("ventes")) / CInt(dr.Item("passages"))
                        End If

                        r(15) = dr.Item("NbJour")

                        ComputeEvolution(r, colDef.diffReal3_1, colDef.Realisation3, colDef.Realisation1)
                        ComputeEvolution(r, colDef.diffReal3_2, colDef.Realisation3, colDef.Realisation2)
                        ComputeEvolution(r, colDef.diffPass3_1, colDef.Passages3, colDef.Passages1)
                        ComputeEvolution(r, colDef.diffPass3_2, colDef.Passages3, colDef.Passages2)
                End Select

            Next

        Next
    End Sub

    ''' <summary>
    ''' One row per month, with the month number in column 0, which FillDayMonthGrid matches against
    ''' each result's Periode field; all data cells start at 0 and the count returned is 12.
    ''' </summary>
    Private Function PrepareMonthGrid() As Integer
        Dim r As Row

        fgResult.Cols(1).Visible = True
        For i As Integer = 1 To 12
            r = fgResult.Rows.Add()
            r(0) = i
            r(1) = MonthName(i)
        Next

        Dim rg As CellRange = fgResult.GetCellRange(fixedRows, 2, fgResult.Rows.Count - fixedRows + 1, 19)
        rg.Data = 0

        PrepareMonthGrid = 12
    End Function

    ''' <summary>
    ''' In one-year mode there is one row per day of refMonth, numbered in columns 0 and 1, with
    ''' numeric cells zeroed and the weekday columns 5, 9 and 15 filled for refYear-2, refYear-1 and
    ''' refYear. In three-period mode the rows are unnumbered and each period's dates go into its
    ''' own fourth column, so a grid row pairs the nth day of each range rather than one calendar
    ''' day.
    ''' </summary>
    Private Function PrepareDayGrid() As Integer
        Dim r As Row, nbDay As Integer

        If typePeriode = nbrPeriodEnum.OneYear Then

            fgResult.Cols(1).Visible = True
            nbDay = DateTime.DaysInMonth(refYear, refMonth)
            ' February gets 29 rows so that the leap day of any of the three years has a row;
            ' DaysInMonth uses refYear alone, which for other months gives the same count in every
            ' year.
            If refMonth = 2 Then
                nbDay = 29
            End If
            For i As Integer = 1 To nbDay
                r = fgResult.Rows.Add()
                r(0) = i
                r(1) = i
                r(2) = 0
                r(3) = 0
                r(4) = 0
                r(6) = 0
                r(7) = 0
                r(8) = 0
                r(12) = 0
                r(13) = 0
                r(14) = 0
                r(11) = 0
                r(18) = 0
                r(19) = 0
                r(10) = 0
                r(16) = 0
                r(17) = 0
                ' Building the 29th of February in a non-leap year throws; the exception is
                ' swallowed, so that year's weekday cell stays empty.
                Try
                    r(15) = WeekdayName(Weekday(New Date(refYear, refMonth, i), vbMonday), True, vbMonday)
                Catch ex As Exception
                End Try
                Try
                    r(9) = WeekdayName(Weekday(New Date(refYear - 1, refMonth, i), vbMonday), True, vbMonday)
                Catch ex As Exception
                End Try
                Try
                    r(5) = WeekdayName(Weekday(New Date(refYear - 2, refMonth, i), vbMonday), True, vbMonday)
                Catch ex As Exception
                End Try
            Next
        Else
            fgResult.Cols(1).Visible = False


            ' Row count is the longest of the three ranges, counted inclusively: a range from the
            ' 1st to the 31st of a month has a difference of 30 days, plus 1 gives 31 rows;
            ' shorter ranges leave their lower cells empty.
            nbDay = Math.Max(udPeriode1.EndDate().Subtract(udPeriode1.StartDate()).Days, Math.Max(udPeriode2.EndDate().Subtract(udPeriode2.StartDate()).Days, udPeriode3.EndDate().Subtract(udPeriode3.StartDate()).Days)) + 1

            For i As Integer = 1 To nbDay
                r = fgResult.Rows.Add()
            Next
            For i As Integer = 0 To udPeriode1.EndDate().Subtract(udPeriode1.StartDate()).Days
                ' This "ddd dd/MM/yyyy" format must match the one FillDayMonthGrid applies to
                ' result dates, since rows are found by comparing these strings.
                fgResult(i + fixedRows, 5) = udPeriode1.StartDate.AddDays(i).ToString("ddd dd/MM/yyyy")
            Next
            For i As Integer = 0 To udPeriode2.EndDate().Subtract(udPeriode2.StartDate()).Days
                fgResult(i + fixedRows, 9) = udPeriode2.StartDate.AddDays(i).ToString("ddd dd/MM/yyyy")
            Next
            For i As Integer = 0 To udPeriode3.EndDate().Subtract(udPeriode3.StartDate()).Days
                fgResult(i + fixedRows, 15) = udPeriode3.StartDate.AddDays(i).ToString("ddd dd/MM/yyyy")
            Next

        End If


        PrepareDayGrid = nbDay
    End Function

    ''' <summary>
    ''' Fills the month level and both day modes with one query per period filtered by idMag,
    ''' writing into that period's block: columns 2-5, 6-9 or 12-15, whose last column is endCol.
    ''' Rows are located by the formatted date in endCol in three-period day mode, otherwise by the
    ''' Periode field compared with column 0, which holds a month number or a day of month. As in
    ''' FillMagGrid, evolutions rely on the earlier periods being filled first.
    ''' </summary>
    Private Sub FillDayMonthGrid()
        Dim dr As C1DataRow, r As Row, i As Integer, j As Integer
        Dim dtStr As String, endCol As Integer, colPassage As Integer, colVente As Integer, colSales As Integer

        For periode As Integer = 0 To 2
            SavePeriode(periode)
            Select Case periode
                Case 0
                    endCol = 5
                    colPassage = 2
                    colVente = 3
                    colSales = 4
                Case 1
                    endCol = 9
                    colPassage = 6
                    colVente = 7
                    colSales = 8
                Case 2
                    endCol = 15
                    colPassage = 12
                    colVente = 13
                    colSales = 14
            End Select
            BeginDatabaseSearch()
            DSStatPassage.Clear()
            Dim fc As New FilterConditions
            fc.Add(New FilterCondition(DSStatPassage, dvStatPassage.TableViewName, "idMag=" & idMag))
            DSStatPassage.Fill(fc, dvStatPassage.TableViewName)
            EndDatabaseSearch()

            For i = 0 To dvStatPassage.Count - 1
                dr = dvStatPassage.Item(i)

                If typeReq = typeReqEnum.jour AndAlso typePeriode = nbrPeriodEnum.threePeriods Then
                    dtStr = CDate(dr.Item("date")).ToString("ddd dd/MM/yyyy")
                    j = fgResult.FindRow(dtStr, fixedRows, endCol, True, True, False)
                Else
                    j = CInt(dr.Item("Periode"))
                    j = fgResult.FindRow(CStr(j), fixedRows, 0, True, True, False)
                End If

                r = fgResult.Rows(j)
                r(colPassage) = dr.Item("passages")
                r(colVente) = dr.Item("ventes")

                If CInt(dr.Item("passages")) = 0 Then
                    r(colSales) = 0
                Else
                    r(colSales) = CInt(dr.Item("ventes")) / CInt(dr.Item("passages"))
                End If

                ' NbJour goes into endCol only at the month level, because at the day level that
                ' column holds weekday or date text.
                If typeReq = typeReqEnum.mois Then
                    r(endCol) = dr.Item("NbJour")
                End If
                Select Case periode
                    Case 1
                        ComputeEvolution(r, colDef.diffReal2_1, colDef.Realisation2, colDef.Realisation1)
                        ComputeEvolution(r, colDef.diffPass2_1, colDef.Passages2, colDef.Passages1)
                    Case 2
                        ComputeEvolution(r, colDef.diffReal3_1, colDef.Realisation3, colDef.Realisation1)
                        ComputeEvolution(r, colDef.diffReal3_2, colDef.Realisation3, colDef.Realisation2)
                        ComputeEvolution(r, colDef.diffPass3_1, colDef.Passages3, colDef.Passages1)
                        ComputeEvolution(r, colDef.diffPass3_2, colDef.Passages3, colDef.Passages2)
                End Select
            Next
        Next


    End Sub

#End Region


    ''' <summary>
    ''' After the base class has handled the total row, its rates and evolutions are overwritten
    ''' with values computed from the total row's own figures, not from the per-row rates.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        Dim r As Row

        MyBase.ComputeTotal(clearGrid)

        r = fgResult.Rows(totalRow)

        ComputePassage(r, colDef.Ventes1, colDef.Passages1, colDef.Realisation1)
        ComputePassage(r, colDef.Ventes2, colDef.Passages2, colDef.Realisation2)
        ComputePassage(r, colDef.Ventes3, colDef.Passages3, colDef.Realisation3)

        ComputeEvolution(r, colDef.diffReal2_1, colDef.Realisation2, colDef.Realisation1)
        ComputeEvolution(r, colDef.diffReal3_1, colDef.Realisation3, colDef.Realisation1)
        ComputeEvolution(r, colDef.diffReal3_2, colDef.Realisation3, colDef.Realisation2)
        ComputeEvolution(r, colDef.diffPass2_1, colDef.Passages2, colDef.Passages1)
        ComputeEvolution(r, colDef.diffPass3_1, colDef.Passages3, colDef.Passages1)
        ComputeEvolution(r, colDef.diffPass3_2, colDef.Passages3, colDef.Passages2)
    End Sub

#Region "Calcul de la grille"

    ''' <summary>
    ''' Rate for the total row: ventes are summed only over data rows whose passages in the same
    ''' period are non-zero, then divided by the passages already in the total row. Rows of (100
    ''' passages, 30 ventes), (0, 10) and (300, 50) give 80 ventes; with 400 passages in the total
    ''' row the rate is 0.2, and the 10 ventes without passages are left out. Zero total passages
    ''' give 0.
    ''' </summary>
    Private Sub ComputePassage(ByVal gridRow As Row, ByVal colVentes As Integer, _
                                   ByVal colPassages As Integer, ByVal colRealisation As Integer)
        Dim vr As Integer = 0

        If CInt(gridRow(colPassages)) = 0 Then
            gridRow(colRealisation) = 0
        Else
            For i As Integer = firstDataRow To lastDataRow
                If CInt(fgResult(i, colPassages)) <> 0 Then
                    vr += CInt(fgResult(i, colVentes))
                End If
            Next
            gridRow(colRealisation) = vr / CInt(gridRow(colPassages))
        End If
    End Sub

    ''' <summary>
    ''' Relative change numerator / denominator - 1, or 0 when the denominator is zero: 220 passages
    ''' against 200 give 0.1, shown as +10 %, and an empty earlier period shows no change instead of
    ''' dividing by zero.
    ''' </summary>
    Private Sub ComputeEvolution(ByVal gridRow As Row, ByVal colDiff As Integer, _
                                     ByVal colNumerateur As Integer, ByVal colDenominateur As Integer)
        gridRow(colDiff) = If(CDbl(gridRow(colDenominateur)) <> 0, (CDbl(gridRow(colNumerateur)) / CDbl(gridRow(colDenominateur))) - 1, 0)
    End Sub
#End Region

#Region "Sauvegarde des périodes"
    ''' <summary>
    ''' Stores the date range of period numPeriode, 0 to 2, just before its query. The filter
    ''' conditions built in the fill routines carry no dates, so this stored range is the only input
    ''' that differs between the three queries. One-year ranges cover a whole year at the store and
    ''' month levels, or one whole month at the day level. Three-period ranges come from the period
    ''' controls.
    ''' </summary>
    Private Sub SavePeriode(ByVal numPeriode As Integer)
        Select Case typeReq
            Case typeReqEnum.magasin
                Select Case typePeriode
                    Case nbrPeriodEnum.OneYear
                        ' dtpAnnee's year shifted by numPeriode - 2: period 0 is two years back
                        ' and period 2 is the selected year itself.
                        slCommun.Utils.StoreDateRange(New Date(dtpAnnee.Value.AddYears(numPeriode - 2).Year, 1, 1), New Date(dtpAnnee.Value.AddYears(numPeriode - 2).Year, 12, 31))
                    Case nbrPeriodEnum.threePeriods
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
                slCommun.Utils.StoreDateRange(New Date(refYear + numPeriode - 2, 1, 1), New Date(refYear + numPeriode - 2, 12, 31))
            Case typeReqEnum.jour
                Select Case typePeriode
                    Case nbrPeriodEnum.OneYear
                        ' The last day comes from DaysInMonth for that same year, so February ends
                        ' on the 29th only in a leap year.
                        slCommun.Utils.StoreDateRange(New Date(refYear + numPeriode - 2, refMonth, 1), New Date(refYear + numPeriode - 2, refMonth, DateTime.DaysInMonth(refYear + numPeriode - 2, refMonth)))
                    Case nbrPeriodEnum.threePeriods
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

#End Region

    ''' <summary>
    ''' Opening a row goes down one level in a new form. A store row opens its months, or in
    ''' three-period mode its days over the same three ranges. A month row opens that month's days
    ''' for the same store, and day rows do nothing. Column 0 supplies the store id or month number
    ''' and column 1 the store name.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        Select Case typeReq
            Case typeReqEnum.magasin
                Using frm As New frmPassageEvolution
                    If typePeriode = nbrPeriodEnum.OneYear Then
                        frm.ShowDialog(gridRow(0), gridRow(1), dtpAnnee.Value.Year)
                    Else
                        frm.ShowDialog(gridRow(0), gridRow(1), udPeriode1, udPeriode2, udPeriode3)
                    End If
                End Using
            Case typeReqEnum.mois
                Using frm As New frmPassageEvolution
                    frm.ShowDialog(idMag, lblMag.Text, gridRow(0), dtpAnnee.Value.Year)
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' Report header: the form title, plus the selection title when not all stores are chosen, or
    ''' the store name at the detail levels.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        If typeReq = typeReqEnum.magasin Then
            If gMagSelector.AllElemSelected Then
                Return Me.Text
            Else
                Return Me.Text & vbCrLf & gMagSelector.Title
            End If
        Else
            Return Me.Text & vbCrLf & lblMag.Text
        End If
    End Function

    ''' <summary>
    ''' Asks which graph to draw: Yes gives passages, No gives transformation rates, and Cancel
    ''' draws nothing.
    ''' </summary>
    Protected Overrides Sub PrintGraph(Optional ByVal fileName As String = Nothing)
        Dim msgBox As New frmMessageBox
        msgBox.YesText = "Passages"
        msgBox.NoText = "Transformation"
        Dim res As Windows.Forms.DialogResult = msgBox.ShowDialog("Voules-vous afficher le graphe des passages ou celui du taux de transformation ?", _
                               "Graphe d'évolution", _
                               SyvozaMessageBoxButtons.YesNoCancel, _
                               System.Windows.Forms.MessageBoxIcon.Question)
        If res = Windows.Forms.DialogResult.Yes Then
            _PrintGraphPassages(fileName)
        ElseIf res = Windows.Forms.DialogResult.No Then
            _PrintGraphRealisation(fileName)
        End If

    End Sub

    ''' <summary>
    ''' Copies each data row's label and the three periods' passages into parallel arrays, one
    ''' series per period. The three evolutions become text hidden data, so 0.1234 becomes 12.34
    ''' followed by " %". The title adds the totals and evolutions read from the total row. The X
    ''' axis is named Mois at every level other than the store level.
    ''' </summary>
    Private Sub _PrintGraphPassages(ByVal fileName As String)
        Dim r As Row, label1(dataRows - 1) As String, label2(dataRows - 1) As String, label3(dataRows - 1) As String
        Dim data1(dataRows - 1) As Double, data2(dataRows - 1) As Double, data3(dataRows - 1) As Double
        Dim evol2_1(dataRows - 1) As String, evol3_1(dataRows - 1) As String, evol3_2(dataRows - 1) As String

        For i As Integer = 0 To dataRows - 1
            r = fgResult.Rows(i + firstDataRow)
            label1(i) = r(colDef.label)
            data1(i) = r(colDef.Passages1)
            label2(i) = r(colDef.label)
            data2(i) = r(colDef.Passages2)
            label3(i) = r(colDef.label)
            data3(i) = r(colDef.Passages3)
            evol2_1(i) = Math.Round(CDbl(r(colDef.diffPass2_1)) * 100, 2).ToString & " %"
            evol3_1(i) = Math.Round(CDbl(r(colDef.diffPass3_1)) * 100, 2).ToString & " %"
            evol3_2(i) = Math.Round(CDbl(r(colDef.diffPass3_2)) * 100, 2).ToString & " %"
        Next

        Using graph As New frmGraph
            graph.SetData(label1, data1, "p", 0)
            graph.SetData(label2, data2, 1)
            graph.SetData(label3, data3, 2)
            If typeReq = typeReqEnum.magasin Then
                graph.SetAxesText("Magasin", "Passages")
            Else
                graph.SetAxesText("Mois", "Passages")
            End If
            graph.AddHiddenData("Evolution P2/P1", evol2_1, "Evolution P3/P1", evol3_1, "Evolution P3/P2", evol3_2)
            graph.RotateAxisX()
            Dim sl() As String = New String() {GetColTitle(0), GetColTitle(1), GetColTitle(2)}
            graph.SetLegendText(sl)
            graph.ShowLegend()
            Dim ttl As String = Me.Text
            If typeReq = typeReqEnum.magasin Then
                If Not gMagSelector.AllElemSelected Then
                    ttl = ttl & vbCrLf & gMagSelector.Title
                End If
            Else
                ttl = ttl & vbCrLf & lblMag.Text
            End If
            r = fgResult.Rows(totalRow)
            ttl = ttl & vbCrLf & String.Format("Totaux    : P1={0:n0}, P2={1:n0}, P3={2:n0}", r(colDef.Passages1), r(colDef.Passages2), r(colDef.Passages3))
            ttl = ttl & vbCrLf & String.Format("Evolutions: P2/P1={0:P}, P3/P1={1:P}, P3/P2={2:P}", r(colDef.diffPass2_1), r(colDef.diffPass3_1), r(colDef.diffPass3_2))
            graph.SetTitle(ttl)
            graph.SetGrid(fgResult)
            graph.ShowDialog(fileName)
        End Using
    End Sub
    ''' <summary>
    ''' Same construction as _PrintGraphPassages, using the transformation rate columns and their
    ''' evolutions; the title totals are the total row rates set by ComputeTotal.
    ''' </summary>
    Private Sub _PrintGraphRealisation(ByVal fileName As String)
        Dim r As Row, label1(dataRows - 1) As String, label2(dataRows - 1) As String, label3(dataRows - 1) As String
        Dim data1(dataRows - 1) As Double, data2(dataRows - 1) As Double, data3(dataRows - 1) As Double
        Dim evol2_1(dataRows - 1) As String, evol3_1(dataRows - 1) As String, evol3_2(dataRows - 1) As String

        For i As Integer = 0 To dataRows - 1
            r = fgResult.Rows(i + firstDataRow)
            label1(i) = r(colDef.label)
            data1(i) = r(colDef.Realisation1)
            label2(i) = r(colDef.label)
            data2(i) = r(colDef.Realisation2)
            label3(i) = r(colDef.label)
            data3(i) = r(colDef.Realisation3)
            evol2_1(i) = Math.Round(CDbl(r(colDef.diffReal2_1)) * 100, 2).ToString & " %"
            evol3_1(i) = Math.Round(CDbl(r(colDef.diffReal3_1)) * 100, 2).ToString & " %"
            evol3_2(i) = Math.Round(CDbl(r(colDef.diffReal3_2)) * 100, 2).ToString & " %"
        Next

        Using graph As New frmGraph
            graph.SetData(label1, data1, "p", 0)
            graph.SetData(label2, data2, 1)
            graph.SetData(label3, data3, 2)
            If typeReq = typeReqEnum.magasin Then
                graph.SetAxesText("Magasin", "Transformation")
            Else
                graph.SetAxesText("Mois", "Transformation")
            End If
            graph.AddHiddenData("Evolution P2/P1", evol2_1, "Evolution P3/P1", evol3_1, "Evolution P3/P2", evol3_2)
            graph.RotateAxisX()
            Dim sl() As String = New String() {GetColTitle(0), GetColTitle(1), GetColTitle(2)}
            graph.SetLegendText(sl)
            graph.ShowLegend()
            Dim ttl As String = Me.Text
            If typeReq = typeReqEnum.magasin Then
                If Not gMagSelector.AllElemSelected Then
                    ttl = ttl & vbCrLf & gMagSelector.Title
                End If
            Else
                ttl = ttl & vbCrLf & lblMag.Text
            End If
            r = fgResult.Rows(totalRow)
            ttl = ttl & vbCrLf & String.Format("Totaux    : P1={0:p}, P2={1:p}, P3={2:p}", r(colDef.Realisation1), r(colDef.Realisation2), r(colDef.Realisation3))
            ttl = ttl & vbCrLf & String.Format("Evolutions: P2/P1={0:P}, P3/P1={1:P}, P3/P2={2:P}", r(colDef.diffReal2_1), r(colDef.diffReal3_1), r(colDef.diffReal3_2))
            graph.SetTitle(ttl)
            graph.SetGrid(fgResult)
            graph.ShowDialog(fileName)
        End Using
    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' At the day level the graph button is left as it is; at the other levels it follows the
        ' other action buttons.
        If typeReq <> typeReqEnum.jour Then
            btGraph.Enabled = enable
        End If
    End Sub

    ''' <summary>
    ''' Switches between one selected year and three free ranges, enabling only the matching
    ''' controls. Action buttons are disabled because the grid no longer reflects the chosen periods
    ''' until the next search.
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
        EnableActionButtons(False)
    End Sub

    Protected Overrides Sub MouseEnterCell(ByVal row As Integer, ByVal col As Integer)
        ' Tooltips appear only on the caption row; the Realisation text describes the rule applied
        ' by ComputePassage to the total row.
        If row = 1 Then
            Select Case col
                Case colDef.Realisation1, colDef.Realisation2, colDef.Realisation3
                    tTip.SetToolTip(fgResult, "Calculé sur les lignes de ventes ayant des passages associés")
                Case colDef.diffReal2_1, colDef.diffReal3_1  'Evolution de la transfo réelle
                    tTip.SetToolTip(fgResult, "Evolution du taux de transformation par rapport à la période 1")
                Case colDef.diffReal3_2
                    tTip.SetToolTip(fgResult, "Evolution du taux de Transformation par rapport à la période 2")
                Case colDef.diffPass2_1, colDef.diffPass3_1
                    tTip.SetToolTip(fgResult, "Evolution des passages par rapport à la période 1")
                Case colDef.diffPass3_2
                    tTip.SetToolTip(fgResult, "Evolution des passages par rapport à la période 2")
            End Select
        End If
    End Sub

    Private Sub rbAnnee_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAnnee.CheckedChanged
        SetTypePeriode()
    End Sub

    Private Sub rbPeriodes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPeriodes.CheckedChanged
        SetTypePeriode()
    End Sub

    Private Sub btGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGraph.Click
        Me.PrintGraph()
    End Sub

    Private Sub frmPassageEvolution_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F6 is a shortcut to the graph, honoured only while the graph button is enabled.
        If e.KeyCode = Keys.F6 AndAlso Me.btGraph.Enabled Then
            Me.PrintGraph()
        End If
    End Sub

#Region "Contrôles de la période"

    ''' <summary>
    ''' Any change of period disables the actions, for the same reason as in SetTypePeriode.
    ''' </summary>
    Private Sub dtpAnnee_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpAnnee.ValueChanged
        EnableActionButtons(False)
    End Sub


    Private Sub udPeriode1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udPeriode1.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub udPeriode2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udPeriode2.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub udPeriode3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udPeriode3.ValueChanged
        EnableActionButtons(False)
    End Sub

#End Region


#Region "Gestion des options d'affichage"
    Protected Overrides Sub SaveDialogOptions()
        ' The three ranges are saved only at the store level or in three-period mode, so forms
        ' working by whole years leave the saved ranges untouched.
        If typeReq = typeReqEnum.magasin Or typePeriode = nbrPeriodEnum.threePeriods Then
            slBase.defs.gDialogOptMgr.SetOption(Me, "du1", udPeriode1.StartDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "au1", udPeriode1.EndDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "du2", udPeriode2.StartDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "au2", udPeriode2.EndDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "du3", udPeriode3.StartDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "au3", udPeriode3.EndDateStr)
        End If
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        ' Options never saved before default to today's date for both start and end.
        If typeReq = typeReqEnum.magasin Or typePeriode = nbrPeriodEnum.threePeriods Then
            udPeriode1.StartDate(CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "du1", Date.Now.ToShortDateString)))
            udPeriode1.EndDate(CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "au1", Date.Now.ToShortDateString)))
            udPeriode2.StartDate(CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "du2", Date.Now.ToShortDateString)))
            udPeriode2.EndDate(CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "au2", Date.Now.ToShortDateString)))
            udPeriode3.StartDate(CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "du3", Date.Now.ToShortDateString)))
            udPeriode3.EndDate(CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "au3", Date.Now.ToShortDateString)))
        End If
    End Sub
#End Region

End Class
