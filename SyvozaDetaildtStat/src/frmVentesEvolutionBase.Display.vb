' Builds and configures the sales-evolution grid of a search form: a 63-column layout that
' compares up to three periods for turnover, margin, margin rate, objective, footfall, conversion,
' pieces, sales, pieces per sale, basket and days. The two ShowDialog overloads choose the mode
' before the base dialog runs. One mode is an element list with search controls; the other is a
' month-by-month view of one element and year. PrepareGrid writes merged band headings on the
' first fixed row and calls PrepareGrid2, which shows or hides columns from the two-period
' checkbox and the colGroupValues dictionary and registers ratio columns through AddAverageCol.
' FillGrid then picks the element or month filling routine from typeReq, which the chosen overload
' set.
Option Explicit On
Option Strict On

Imports System.Math


Imports Syvoza.slCommun
Imports Syvoza.slCommun.Tools
Imports Syvoza.slCommun.Tools.XTypeComputation
Imports Syvoza.slBase
Imports Syvoza.slBase.BaseConst
Imports Syvoza.slBase.Tools
Imports Syvoza.slBaseGrid
Imports Syvoza.slConnect
Imports Syvoza.slConnect.ConnectTools
Imports System.Transactions
Imports C1.Win.C1FlexGrid
Imports System.Diagnostics.Eventing.Reader


Partial Public Class frmVentesEvolutionBase
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Column positions: 0 id, 1 name, 2-7 C.A., 8-13 margin, 14-17 margin rate, 18-24 objective
    ''' (each period followed by its achievement %), 25-30 passages, 31-36 conversion, 37-42 pieces,
    ''' 43-48 sales, 49-52 pieces per sale, 53-56 basket, 57-59 days, 60-62 PA1-PA3 with no band
    ''' heading. PrepareGrid and PrepareGrid2 address columns only by these positions, and
    ''' PrepareGrid2 does nothing unless there are exactly 63, so adding, removing or reordering an
    ''' entry means renumbering every index used there.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc("idElem", cGridColDesc.gridColType.xTypeInt, 1),
        New cGridColDesc("Magasin", cGridColDesc.gridColType.xTypeFixCaption),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P2", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P2", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypePctStars),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypePctStars),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypePctStars),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("% réal.", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("% réal.", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeAmount, 2),
        New cGridColDesc("% réal.", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P2", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypePct, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypePct, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypePct, 2),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P2", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeNumDec, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeNumDec, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeNumDec, 2),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P2", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("% P3/P2", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypePctStars),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypePctStars),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypePctStars),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeAmount),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeAmount),
        New cGridColDesc("P3 ", cGridColDesc.gridColType.xTypeAmount),
        New cGridColDesc("% P2/P1", cGridColDesc.gridColType.xTypePct),
        New cGridColDesc("P1", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("P2", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("P3", cGridColDesc.gridColType.xTypeInt, 2),
        New cGridColDesc("PA1", cGridColDesc.gridColType.xTypeAmount, 3),
        New cGridColDesc("PA2", cGridColDesc.gridColType.xTypeAmount, 3),
        New cGridColDesc("PA3", cGridColDesc.gridColType.xTypeAmount, 3)
        }

    Protected typePeriode As nbrPeriodEnum = nbrPeriodEnum.Year
    ''' <summary>
    ''' Selects element mode or monthly mode; set by both ShowDialog overloads and read by
    ''' PrepareGrid for the column 1 caption and by FillGrid to choose the filling routine.
    ''' </summary>
    Protected typeReq As typeReqEnum = typeReqEnum.elem
    ''' <summary>
    ''' Appended to the window title and used as the column 1 caption in element mode; when left
    ''' empty the title ends with a trailing space and the caption is blank.
    ''' </summary>
    Protected typeElem As String = ""
    Protected elemList As New List(Of Integer)

    Sub New()

        ' Cet appel de méthode est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' Two fixed rows: row 0 carries the merged band headings written in PrepareGrid, leaving
        ' row 1 for the per-column captions.
        Me.fixedRows = 2
        ' Keeps the id and name columns (0 and 1) in place while the wide block of figures scrolls
        ' horizontally.
        Me.FrozenCols = 2
        Me.fgAllowSorting = AllowSortingEnum.None
        ColList = myColList
        SetIcon(My.Resources.EvolCA_16)
        lblLegende.Visible() = False
        RequiredAccess = UserAccess.uAdmin

    End Sub

    ''' <summary>
    ''' Element-list mode: the element selector, period box and search button are shown, and the
    ''' search waits for the user because AutoSearch is off.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult

        Me.Text = "Evolution du C.A. " & typeElem
        ' Clearing refYear and idElem drops values that an earlier monthly call on the same
        ' instance may have left behind.
        refYear = 0
        idElem = -1
        typeReq = typeReqEnum.elem
        ColList = myColList
        lblTitle.Visible = False
        elemSel.Visible = True
        gbPeriode.Visible = True
        btSearch.Visible = True
        stBarMnuColSel.Enabled = True
        AutoSearch = False
        ' A fresh dictionary holding True for every colMenu value turns every column group on and
        ' guarantees that every key PrepareGrid2 reads is present.
        colGroupValues = New Dictionary(Of colMenu, Boolean)
        For Each p In [Enum].GetValues(GetType(colMenu))
            colGroupValues.Add(CType(p, colMenu), True)
        Next

        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' Monthly mode for one element and one year: the selectors and search button are hidden,
    ''' nomElem becomes the title label, and the search runs automatically since there is no button
    ''' to start it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idElem As Integer, ByVal nomElem As String, ByVal annee As Integer, ByVal onlyTwoPeriods As Boolean, ByVal _colValues As Dictionary(Of colMenu, Boolean)) As DialogResult

        Me.Text = "Evolution mensuelle du C.A. " & typeElem
        refYear = annee
        Me.idElem = idElem
        typeReq = typeReqEnum.mois
        ColList = myColList
        lblTitle.Visible = True
        elemSel.Visible = False
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblTitle.Text = nomElem
        ' The year picker is set to January 1 of annee, so only its year part carries the request.
        dtpAnnee.Value = New Date(annee, 1, 1)
        chkOnlyTwoPeriods.Checked = onlyTwoPeriods
        ' The caller's dictionary object is stored by reference, not copied, and must contain
        ' every colMenu key that PrepareGrid2 reads, or the indexer throws KeyNotFoundException;
        ' the column menu is disabled below so the groups stay as passed in.
        colGroupValues = _colValues
        stBarMnuColSel.Enabled = False
        AutoSearch = True

        Return MyBase.ShowDialog()

    End Function

    Protected Overrides Sub PrepareGrid()

        MyBase.PrepareGrid()

        Dim row As Row
        Dim rng As CellRange

        ' Row 0 becomes the band-heading row: double height, bold and centred, with merging
        ' allowed so that the identical text written across each range below can display as one
        ' heading.
        row = fgResult.Rows(0)
        row.AllowMerging = True
        row.Height = fgResult.Rows.DefaultSize * 2
        row.TextAlign = TextAlignEnum.CenterCenter
        row.Style.Font = New Drawing.Font(row.Style.Font, FontStyle.Bold)

        ' Each range spans row 0 over one block of myColList; the bounds must track the column
        ' positions listed there, for example C.A. covers 2 to 7 and Objectif covers 18 to 24.
        rng = fgResult.GetCellRange(0, 2, 0 , 7)
        rng.Data = "C.A."
        rng = fgResult.GetCellRange(0, 8, 0, 13)
        rng.Data = "Marge (HT)"
        rng = fgResult.GetCellRange(0, 14, 0, 17)
        rng.Data = "Taux marge"
        rng = fgResult.GetCellRange(0, 18, 0, 24)
        rng.Data = "Objectif"
        rng = fgResult.GetCellRange(0, 25, 0, 30)
        rng.Data = "Passages"
        rng = fgResult.GetCellRange(0, 31, 0, 36)
        rng.Data = "Tx. Transformation"
        rng = fgResult.GetCellRange(0, 37, 0, 42)
        rng.Data = "Nbr. pièces"
        rng = fgResult.GetCellRange(0, 43, 0, 48)
        rng.Data = "Nbr. ventes"
        rng = fgResult.GetCellRange(0, 49, 0, 52)
        rng.Data = "Pièces/vente"
        rng = fgResult.GetCellRange(0, 53, 0, 56)
        rng.Data = "Panier moy."
        rng = fgResult.GetCellRange(0, 57, 0, 59)
        rng.Data = "Nbr. jours"

        ' Column 1 holds element names in element mode and months in monthly mode, so its caption
        ' follows typeReq.
        If typeReq = typeReqEnum.elem Then
            fgResult.Cols(1).Caption = typeElem
        Else
            fgResult.Cols(1).Caption = "Mois"
        End If

        ' PrepareGrid2 runs before AutoSizeCols so widths are computed on the final set of visible
        ' columns and ratio settings.
        PrepareGrid2()

        fgResult.AutoSizeCols()

    End Sub

    Private Sub PrepareGrid2()

        ' Any other count means the layout from myColList is not yet in place, and every index
        ' below would point at the wrong column or past the end.
        If fgResult.Cols.Count <> 63 Then Return

        EnableActionButtons(False)
        ' CleanAverageCols runs before the AddAverageCol calls below, so each pass sets up the
        ' ratio columns again for the current checkbox state.
        CleanAverageCols()

        ' Two-period mode shows P1, P2 and % P2/P1 (columns 2, 3, 5); otherwise only P3, % P3/P1
        ' and % P3/P2 (4, 6, 7) are shown, and the same pattern repeats in each six-column block.
        fgResult.Cols(2).Visible = chkOnlyTwoPeriods.Checked
        fgResult.Cols(3).Visible = chkOnlyTwoPeriods.Checked
        fgResult.Cols(4).Visible = Not chkOnlyTwoPeriods.Checked
        fgResult.Cols(5).Visible = chkOnlyTwoPeriods.Checked
        fgResult.Cols(6).Visible = Not chkOnlyTwoPeriods.Checked
        fgResult.Cols(7).Visible = Not chkOnlyTwoPeriods.Checked

        ' The same period pattern is further gated by the group's menu flag; for example, with the
        ' checkbox ticked and marge on, columns 8, 9 and 11 show and 10, 12 and 13 hide, while
        ' with marge off all six hide whatever the checkbox says.
        fgResult.Cols(8).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.marge)
        fgResult.Cols(9).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.marge)
        fgResult.Cols(10).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.marge)
        fgResult.Cols(11).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.marge)
        fgResult.Cols(12).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.marge)
        fgResult.Cols(13).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.marge)

        ' Four-column blocks (margin rate, pieces per sale, basket) always keep their P1 and P2
        ' columns when the group is on, add P3 only in three-period mode, and show their single %
        ' P2/P1 column only in two-period mode.
        fgResult.Cols(14).Visible = colGroupValues(colMenu.tauxMarge)
        fgResult.Cols(15).Visible = colGroupValues(colMenu.tauxMarge)
        fgResult.Cols(16).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.tauxMarge)
        fgResult.Cols(17).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.tauxMarge)


        fgResult.Cols(25).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.passage)
        fgResult.Cols(26).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.passage)
        fgResult.Cols(27).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.passage)
        fgResult.Cols(28).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.passage)
        fgResult.Cols(29).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.passage)
        fgResult.Cols(30).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.passage)

        fgResult.Cols(31).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.txTransfo)
        fgResult.Cols(32).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.txTransfo)
        fgResult.Cols(33).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.txTransfo)
        fgResult.Cols(34).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.txTransfo)
        fgResult.Cols(35).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.txTransfo)
        fgResult.Cols(36).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.txTransfo)

        fgResult.Cols(37).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPieces)
        fgResult.Cols(38).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPieces)
        fgResult.Cols(39).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPieces)
        fgResult.Cols(40).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPieces)
        fgResult.Cols(41).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPieces)
        fgResult.Cols(42).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPieces)

        fgResult.Cols(43).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrVentes)
        fgResult.Cols(44).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrVentes)
        fgResult.Cols(45).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrVentes)
        fgResult.Cols(46).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrVentes)
        fgResult.Cols(47).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrVentes)
        fgResult.Cols(48).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrVentes)

        fgResult.Cols(49).Visible = colGroupValues(colMenu.nbrPcVt)
        fgResult.Cols(50).Visible = colGroupValues(colMenu.nbrPcVt)
        fgResult.Cols(51).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPcVt)
        fgResult.Cols(52).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.nbrPcVt)

        fgResult.Cols(53).Visible = colGroupValues(colMenu.panMoy)
        fgResult.Cols(54).Visible = colGroupValues(colMenu.panMoy)
        fgResult.Cols(55).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.panMoy)
        fgResult.Cols(56).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.panMoy)


        ' Day-count columns depend on ElemSelectorType being FilterTableType.jour rather than on
        ' the period checkbox, so all three periods show together.
        fgResult.Cols(57).Visible = ElemSelectorType = FilterTableType.jour AndAlso colGroupValues(colMenu.nbrJour)
        fgResult.Cols(58).Visible = ElemSelectorType = FilterTableType.jour AndAlso colGroupValues(colMenu.nbrJour)
        fgResult.Cols(59).Visible = ElemSelectorType = FilterTableType.jour AndAlso colGroupValues(colMenu.nbrJour)


        ' Objective columns alternate value and achievement %: two-period mode shows 18 to 21 plus
        ' % P2/P1 in 24, and three-period mode shows only P3 and its achievement in 22 and 23.
        fgResult.Cols(18).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)
        fgResult.Cols(20).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)

        fgResult.Cols(22).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)


        fgResult.Cols(19).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)
        fgResult.Cols(21).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)

        fgResult.Cols(23).Visible = Not chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)
        fgResult.Cols(24).Visible = chkOnlyTwoPeriods.Checked AndAlso colGroupValues(colMenu.objectif)

        ' Each AddAverageCol call names a target column followed by two source columns taken from
        ' the layout; for example 49, pieces per sale for P1, is paired with 37, pieces for P1,
        ' and 43, sales for P1, and 14, margin rate for P1, is paired with C.A. P1 in 2 and PA1 in
        ' 60.
        If chkOnlyTwoPeriods.Checked Then

            ' Objective achievement columns use the objective value with its own period's C.A.: 21
            ' from C.A. P2 (3) and objective P2 (20), 19 from C.A. P1 (2) and objective P1 (18).
            AddAverageCol(21, 3, 20)
            AddAverageCol(19, 2, 18)

            AddAverageCol(49, 37, 43)
            AddAverageCol(50, 38, 44)
            AddAverageCol(14, 2, 60)
            AddAverageCol(15, 3, 61)
            AddAverageCol(53, 2, 43)
            AddAverageCol(54, 3, 44)
            AddAverageCol(31, 43, 25)
            AddAverageCol(32, 44, 26)

        Else
            ' Three-period mode registers the P3 counterpart of each ratio as well (23, 51, 16,
            ' 55, 33), reading the P3 source columns 4, 39, 45, 62 and 27.
            AddAverageCol(23, 4, 22)

            AddAverageCol(49, 37, 43)
            AddAverageCol(50, 38, 44)
            AddAverageCol(51, 39, 45)
            AddAverageCol(14, 2, 60)
            AddAverageCol(15, 3, 61)
            AddAverageCol(16, 4, 62)
            AddAverageCol(53, 2, 43)
            AddAverageCol(54, 3, 44)
            AddAverageCol(55, 4, 45)
            AddAverageCol(31, 43, 25)
            AddAverageCol(32, 44, 26)
            AddAverageCol(33, 45, 27)

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the typeReq value set by whichever ShowDialog overload opened the form,
    ''' returning whatever integer the chosen routine produces.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer

        If typeReq = typeReqEnum.elem Then
            Return FillGridElem()
        Else
            Return FillGridMonth()
        End If

    End Function

End Class
