' Fills a comparison grid of sales figures over two or three periods, which are either calendar
' years counted back from a chosen year or user-entered date ranges. Rows are prepared per
' selected store or client element, or per month. After the base class fills and totals the grid,
' each row's evolution columns get a ratio of a later period to an earlier one, minus one. The
' period mode and the two-period checkbox drive the grid layout, legend, print headers, chart
' series and zoom dialogs, so changing either one rebuilds the grid through PrepareGrid2. Options
' for objective requests are saved and restored through the dialog option manager.
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid

Partial Public Class frmVentesEvolutionBase
    Inherits Syvoza.slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Plain container with public fields and no behaviour: amounts are Decimal, counts are
    ''' Integer, and all start at zero.
    ''' </summary>
    Private Class CAResult
        Public ca As Decimal
        Public pa As Decimal
        Public nbp As Decimal
        Public nbv As Integer
        Public pvht As Decimal
        Public nbrJ As Integer
        Public pass As Integer
    End Class
    '========================================================================================
    Protected Sub PrepareGridElem()

        ' Builds one grid row per selected element, taking the store selector when
        ' ElemSelectorType is tMag and the client selector otherwise.
        Dim selectedElemList As cBaseElemSel
        If Me.ElemSelectorType = FilterTableType.tMag Then
            selectedElemList = slCommun.defs.gMagSelector
        Else
            selectedElemList = slCommun.defs.gClientSelector
        End If
        ' elemList is cleared and refilled in the same loop as the rows, so entry i of elemList
        ' holds the id of the i-th data row, in selector order.
        elemList.Clear()

        For i As Integer = 0 To selectedElemList.SelectedElemList.Count - 1
            elemList.Add(CInt(selectedElemList.SelectedElemList(i).Item("id")))
            ' Column 0 holds the element id and column 1 its "raison_sociale" text; the value
            ' columns are filled later.
            With fgResult.Rows.Add
                .Item(0) = CInt(selectedElemList.SelectedElemList(i).Item("id"))
                .Item(1) = CStr(selectedElemList.SelectedElemList(i).Item("raison_sociale"))
            End With
        Next

        ' Value columns from 2 up to 62 are set to 0, so rows with no figures still show numbers
        ' and evolution ratios read zeros instead of empty cells.
        fgResult.GetCellRange(fixedRows, 2, fgResult.Rows.Count - fixedRows + 1, 62).Data = 0
    End Sub
    ''' <summary>
    ''' Builds twelve month rows: column 0 holds the month number 1 to 12, column 1 its full
    ''' localized name from MonthName.
    ''' </summary>
    Protected Sub PrepareGridMonth()
        For i As Integer = 1 To 12
            With fgResult.Rows.Add
                .Item(0) = i
                .Item(1) = MonthName(i, False)
            End With
        Next

        fgResult.GetCellRange(fixedRows, 2, fgResult.Rows.Count - fixedRows + 1, 62).Data = 0
    End Sub
    Protected Overrides Sub PostFillGrid()
        ' The legend applies only to year mode; date-range mode hides it. Labels run from newest
        ' to oldest: for a chosen year Y, two periods give P2 = Y and P1 = Y-1, and three periods
        ' give P3 = Y, P2 = Y-1, P1 = Y-2.
        If typePeriode = nbrPeriodEnum.Year Then
            Me.lblLegende.Visible = True
            '---- Préparation des légendes des colonnes de périodes
            If chkOnlyTwoPeriods.Checked = True Then
                lblLegende.Text = String.Format("P2: {0}, P1: {1}", dtpAnnee.Value.Year, dtpAnnee.Value.Year - 1)
            Else
                lblLegende.Text = String.Format("P3: {0}, P2: {1}, P1: {2}", dtpAnnee.Value.Year, dtpAnnee.Value.Year - 1, dtpAnnee.Value.Year - 2)
            End If
        Else
            lblLegende.Visible = False
        End If
        ' The legend is set before the base post-fill step runs.
        MyBase.PostFillGrid()
    End Sub
    ''' <summary>
    ''' Each ComputeEvolution call takes (result column, numerator column, denominator column). In
    ''' two-period mode each result compares the P2 column to the P1 column, e.g. column 5 = col 3 /
    ''' col 2 - 1. In three-period mode the results come in sets such as 5 = P2/P1, 6 = P3/P1 and 7
    ''' = P3/P2, the order PrintGraph uses for its labels.
    ''' </summary>
    Protected Sub ComputeEvolutions(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        '--- calcul des évolutions sur les diverses valeurs
        '----------------
        If Me.chkOnlyTwoPeriods.Checked = True Then
            ComputeEvolution(gridRow, 5, 3, 2)
            ComputeEvolution(gridRow, 11, 9, 8)
            ComputeEvolution(gridRow, 17, 15, 14)

            ComputeEvolution(gridRow, 40, 38, 37)
            ComputeEvolution(gridRow, 46, 44, 43)
            ComputeEvolution(gridRow, 52, 50, 49)
            ComputeEvolution(gridRow, 56, 54, 53)

            ' In this two-period group the numerator and denominator columns sit two apart, 20 and
            ' 18, unlike the adjacent pairs above.
            ComputeEvolution(gridRow, 24, 20, 18)
            ComputeEvolution(gridRow, 28, 26, 25)
            ComputeEvolution(gridRow, 34, 32, 31)
        Else
            ComputeEvolution(gridRow, 5, 3, 2)
            ComputeEvolution(gridRow, 6, 4, 2)
            ComputeEvolution(gridRow, 7, 4, 3)

            ComputeEvolution(gridRow, 12, 10, 8)
            ComputeEvolution(gridRow, 13, 10, 9)

            ComputeEvolution(gridRow, 41, 39, 37)
            ComputeEvolution(gridRow, 42, 39, 38)
            ComputeEvolution(gridRow, 47, 45, 43)
            ComputeEvolution(gridRow, 48, 45, 44)

            ComputeEvolution(gridRow, 29, 27, 25)
            ComputeEvolution(gridRow, 30, 27, 26)
            ComputeEvolution(gridRow, 35, 33, 31)
            ComputeEvolution(gridRow, 36, 33, 32)

        End If
    End Sub
    Private Sub ComputeEvolution(ByVal gridRow As C1.Win.C1FlexGrid.Row, ByVal colDiff As Integer, ByVal colNumerateur As Integer, ByVal colDenominateur As Integer)
        ' Writes numerator/denominator - 1 as a fraction. For example, 250 against 200 gives 0.25
        ' (+25 %). A zero denominator yields 0 rather than a division error, so a period with no
        ' figures shows no change.
        gridRow(colDiff) = If(CDbl(gridRow(colDenominateur)) <> 0, CDbl(gridRow(colNumerateur)) / CDbl(gridRow(colDenominateur)) - 1, 0)
    End Sub

    ''' <summary>
    ''' The base class sums the rows first. The evolutions on the total row are then recomputed from
    ''' those totals, because ratios cannot be summed like amounts.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        MyBase.ComputeTotal(clearGrid)
        ComputeEvolutions(fgResult.Rows(totalRow))
    End Sub
    ''' <summary>
    ''' Drill-down exists only for objective requests in year mode. It opens the store or client
    ''' detail dialog with the row's id (column 0), name (column 1), the chosen year, the two-period
    ''' flag and the current column visibility. Using disposes the dialog once the modal call
    ''' returns.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Select Case typeReq
            Case typeReqEnum.Objectif
                If Me.typePeriode = nbrPeriodEnum.Year Then
                    If ElemSelectorType = FilterTableType.tMag Then
                        Using frm = New frmVentesEvolutionMag
                            frm.ShowDialog(CInt(gridRow(0)), CStr(gridRow(1)), dtpAnnee.Value.Year, chkOnlyTwoPeriods.Checked, colGroupValues)
                        End Using
                    Else
                        Using frm = New frmVentesEvolutionClient
                            frm.ShowDialog(CInt(gridRow(0)), CStr(gridRow(1)), dtpAnnee.Value.Year, chkOnlyTwoPeriods.Checked, colGroupValues)
                        End Using
                    End If
                End If
        End Select
    End Sub
    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' The graph button follows the other action buttons. The period-change handlers below
        ' disable them all, so a chart is never drawn from results computed for other inputs.
        btGraph.Enabled = enable
    End Sub

    ''' <summary>
    ''' p is a 0-based period index, with 0 the earliest period. In year mode the year is selected -
    ''' (1 or 2) + p. With three periods and chosen year Y, p = 0 gives Y-2 and p = 2 gives Y, each
    ''' as 1 Jan to 31 Dec. In date mode p selects one of the three range controls; any other p
    ''' leaves the ByRef dates as the caller passed them.
    ''' </summary>
    Protected Sub GetPeriode(ByVal p As Integer, ByRef startDate As Date, ByRef endDate As Date)
        Select Case typePeriode
            Case nbrPeriodEnum.Year
                With dtpAnnee
                    Dim annee As Integer
                    annee = dtpAnnee.Value.Year - If(chkOnlyTwoPeriods.Checked, 1, 2) + p
                    startDate = New Date(annee, 1, 1)
                    endDate = New Date(annee, 12, 31)
                End With
            Case nbrPeriodEnum.Dates
                With Me
                    Select Case p
                        Case 0
                            startDate = udPeriode1.StartDate
                            endDate = udPeriode1.EndDate

                        Case 1
                            startDate = udPeriode2.StartDate
                            endDate = udPeriode2.EndDate

                        Case 2
                            startDate = udPeriode3.StartDate
                            endDate = udPeriode3.EndDate
                    End Select
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Enables only the inputs the chosen mode uses. The third date range is active only when three
    ''' periods are wanted. If neither radio button is checked, typePeriode keeps its value but the
    ''' grid is still rebuilt.
    ''' </summary>
    Private Sub SetTypePeriode()
        If rbAnnee.Checked = True Then
            Me.udPeriode1.Enabled = False
            Me.udPeriode2.Enabled = False
            Me.udPeriode3.Enabled = False
            Me.dtpAnnee.Enabled = True
            typePeriode = nbrPeriodEnum.Year
        ElseIf rbPeriodes.Checked = True Then
            Me.dtpAnnee.Enabled = False
            Me.udPeriode1.Enabled = True
            Me.udPeriode2.Enabled = True
            Me.udPeriode3.Enabled = Me.chkOnlyTwoPeriods.Checked = False
            typePeriode = nbrPeriodEnum.Dates
        End If

        ' PrepareGrid2 rebuilds the layout, because the mode and the period count change which
        ' columns exist.
        PrepareGrid2()
    End Sub

    Private Sub rbAnnee_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAnnee.CheckedChanged
        SetTypePeriode()
    End Sub

    Private Sub rbTroisPeriodes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPeriodes.CheckedChanged
        SetTypePeriode()
    End Sub

    ''' <summary>
    ''' The two/three-period choice changes the column count, so it goes through the same path as
    ''' the mode radios.
    ''' </summary>
    Private Sub chkOnlyTwoPeriods_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnlyTwoPeriods.CheckedChanged
        '-----------------------------------------------------------------------------------------------------------
        SetTypePeriode()
    End Sub

    Protected Overrides Sub ColMenuPressed(tag As Integer, isPressed As Boolean)
        ' The menu tag is the colMenu value whose visibility flag is toggled. The grid is rebuilt
        ' to show or hide those columns.
        colGroupValues(CType(tag, colMenu)) = isPressed
        PrepareGrid2()
    End Sub
    Private Sub dtpAnnee_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtpAnnee.ValueChanged
        EnableActionButtons(False)
    End Sub
    Private Sub udPeriode1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles udPeriode1.ValueChanged
        EnableActionButtons(False)
    End Sub
    Private Sub udPeriode2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles udPeriode2.ValueChanged
        EnableActionButtons(False)
    End Sub
    Private Sub udPeriode3_ValueChanged(sender As System.Object, e As System.EventArgs) Handles udPeriode3.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub btGraph_Click(sender As System.Object, e As System.EventArgs) Handles btGraph.Click
        PrintGraph()
    End Sub
    Private Sub frmVentesEvolutionBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F6 draws the chart only while the graph button is enabled, that is, only after a
        ' computation that has not been invalidated since.
        If e.KeyCode = Keys.F6 And btGraph.Enabled = True Then
            Me.PrintGraph()
        End If
    End Sub
    ''' <summary>
    ''' Each data row gives a category label (column 1) and one amount per period from columns 2, 3
    ''' and 4. Evolution columns 5 to 7 become percentage strings rounded to two decimals; for
    ''' example 0.12345 becomes "12.35 %". These strings are attached as hidden tooltip data. In
    ''' two-period mode the third-period arrays stay unfilled and are never passed to the chart.
    ''' </summary>
    Protected Overrides Sub PrintGraph(Optional ByVal fileName As String = Nothing)
        Dim dataD(dataRows - 1) As String
        Dim dataE(dataRows - 1) As String
        Dim dataF(dataRows - 1) As String
        Dim dataD3(dataRows - 1) As Double
        Dim dataF3(dataRows - 1) As Double
        Dim dataF2(dataRows - 1) As Double
        Dim dataE3E2(dataRows - 1) As String
        Dim dataF2F1(dataRows - 1) As String
        Dim dataF3F2(dataRows - 1) As String

        Dim r As Integer
        Dim gridRow As C1.Win.C1FlexGrid.Row
        For r = 0 To dataRows - 1
            ' firstDataRow skips the fixed header rows, so array index r maps to grid row r +
            ' firstDataRow.
            gridRow = fgResult.Rows(r + firstDataRow)
            dataD(r) = CStr(gridRow(1))
            dataD3(r) = CDbl(gridRow(2))
            dataE(r) = CStr(gridRow(1))
            dataF3(r) = CDbl(gridRow(3))
            If Me.chkOnlyTwoPeriods.Checked = False Then
                dataF(r) = CStr(gridRow(1))
                dataF2(r) = CDbl(gridRow(4))
            End If
            dataE3E2(r) = Math.Round(CDbl(gridRow(5)) * 100, 2).ToString & " %"
            If Me.chkOnlyTwoPeriods.Checked = False Then
                dataF2F1(r) = Math.Round(CDbl(gridRow(6)) * 100, 2).ToString & " %"
                dataF3F2(r) = Math.Round(CDbl(gridRow(7)) * 100, 2).ToString & " %"
            End If
        Next

        Using frm = New frmGraph
            frm.SetData(dataD, dataD3, "c", 0)
            frm.SetData(dataE, dataF3, 1)
            ' Tooltips are attached to the last series, the newest period, whose index depends on
            ' the period count.
            If Me.chkOnlyTwoPeriods.Checked = True Then
                frm.SetSerieToolTipDisplay(1)
                frm.AddHiddenData("Evolution P2/P1", dataE3E2)
                If Me.typeReq = typeReqEnum.Objectif Then
                    frm.SetAxesText(typeElem, "Montant P2")
                Else
                    frm.SetAxesText("Mois", "Montant P2")
                End If
            Else
                frm.SetData(dataF, dataF2, 2)
                frm.SetSerieToolTipDisplay(2)
                frm.AddHiddenData("Evolution P2/P1", dataE3E2, _
                                  "Evolution P3/P1", dataF2F1, _
                                  "Evolution P3/P2", dataF3F2)
                If Me.typeReq = typeReqEnum.Objectif Then
                    frm.SetAxesText(typeElem, "Montant P3")
                Else
                    frm.SetAxesText("Mois", "Montant P3")
                End If
            End If
            frm.RotateAxisX()
            Dim serieTitles() As String
            If Me.chkOnlyTwoPeriods.Checked = True Then
                serieTitles = New String() {GetColTitle(0), GetColTitle(1)}
            Else
                serieTitles = New String() {GetColTitle(0), GetColTitle(1), GetColTitle(2)}
            End If
            frm.SetLegendText(serieTitles)
            frm.ShowLegend()

            ' The title is the form caption plus the selector title when only part of the stores
            ' or clients is selected (objective requests), or the label title otherwise. The total
            ' row's amounts are then added as currency and its evolutions as percentages.
            Dim title As String = Me.Text
            If typeReq = typeReqEnum.Objectif Then
                If ElemSelectorType = FilterTableType.tMag Then
                    If slCommun.defs.gMagSelector.AllElemSelected = False Then
                        title += vbCrLf + slCommun.defs.gMagSelector.Title
                    End If
                Else
                    If slCommun.defs.gClientSelector.AllElemSelected = False Then
                        title += vbCrLf + slCommun.defs.gClientSelector.Title
                    End If
                End If
            Else
                title += vbCrLf + lblTitle.Text
            End If
            gridRow = fgResult.Rows(totalRow)
            If Me.chkOnlyTwoPeriods.Checked = True Then
                title += vbCrLf + String.Format("Totaux    : P1={0:C}, P2={1:C}", gridRow(2), gridRow(3))
                title += vbCrLf + String.Format("Evolutions: P2/P1={0:P}", gridRow(5))
            Else
                title += vbCrLf + String.Format("Totaux    : P1={0:C}, P2={1:C}, P3={2:C}", gridRow(2), gridRow(3), gridRow(4))
                title += vbCrLf + String.Format("Evolutions: P2/P1={0:P}, P3/P1={1:P}, P3/P2={2:P}", gridRow(5), gridRow(6), gridRow(7))
            End If

            frm.SetTitle(title)
            frm.SetGrid(fgResult)
            frm.ShowDialog(fileName)
        End Using
    End Sub
    ''' <summary>
    ''' colNumber is 0-based, and any value other than 0 to 2 throws, even in year mode. Arithmetic
    ''' binds tighter than &amp;, so in year mode with two periods, colNumber 1 gives "Période 2", a
    ''' line break, then the chosen year itself.
    ''' </summary>
    Private Function GetColTitle(ByVal colNumber As Integer) As String
        Dim result As String

        Dim p As ucDateRange = Nothing
        Select Case colNumber
            Case 0
                p = udPeriode1
            Case 1
                p = udPeriode2
            Case 2
                p = udPeriode3
            Case Else
                Throw New cTools.SyvozaException("Valeur impossible: " & colNumber)
        End Select
        If typePeriode = nbrPeriodEnum.Year Then
            If chkOnlyTwoPeriods.Checked = True Then
                result = "Période " & colNumber + 1 & vbCrLf & dtpAnnee.Value.Year - 1 + colNumber
            Else
                result = "Période " & colNumber + 1 & vbCrLf & dtpAnnee.Value.Year - 2 + colNumber
            End If
        Else
            result = "Période " & colNumber + 1 & vbCrLf & p.StartDateStr & " au " & p.EndDateStr
        End If
        Return result
    End Function
    ''' <summary>
    ''' Cell (0,0) always takes the store selector's title. Rows 1 to 3 of column 0 list the
    ''' periods, oldest first: years in year mode, start and end dates in date mode. Row 3 is
    ''' written only when there are three periods.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        headerTable = cp.PrepareHeaderTable()
        cp.AddTableText(headerTable, 0, 0, slCommun.defs.gMagSelector.Title, CGridPrinter.PrintStyleEnum.small, True)
        Select Case typePeriode
            Case nbrPeriodEnum.Year
                If chkOnlyTwoPeriods.Checked = True Then
                    Me.headerTable.Cells(1, 0).Text = String.Format("P1: {0}", dtpAnnee.Value.Year - 1)
                    Me.headerTable.Cells(2, 0).Text = String.Format("P2: {0}", dtpAnnee.Value.Year)
                Else
                    Me.headerTable.Cells(1, 0).Text = String.Format("P1: {0}", dtpAnnee.Value.Year - 2)
                    Me.headerTable.Cells(2, 0).Text = String.Format("P2: {0}", dtpAnnee.Value.Year - 1)
                    Me.headerTable.Cells(3, 0).Text = String.Format("P3: {0}", dtpAnnee.Value.Year)
                End If
            Case nbrPeriodEnum.Dates
                Me.headerTable.Cells(1, 0).Text = String.Format("P1: {0} au {1}", udPeriode1.StartDateStr, udPeriode1.EndDateStr)
                Me.headerTable.Cells(2, 0).Text = String.Format("P2: {0} au {1}", udPeriode2.StartDateStr, udPeriode2.EndDateStr)
                If Me.chkOnlyTwoPeriods.Checked = False Then
                    Me.headerTable.Cells(3, 0).Text = String.Format("P3: {0} au {1}", udPeriode3.StartDateStr, udPeriode3.EndDateStr)
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Options are persisted only for objective requests. They cover the checkbox, the mode as its
    ''' enum number in text, all six range dates (including the third range when unused), and each
    ''' colMenu flag keyed by its enum name.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        If typeReq = typeReqEnum.Objectif Then
            slBase.defs.gDialogOptMgr.SetOption(Me, chkOnlyTwoPeriods)
            slBase.defs.gDialogOptMgr.SetOption(Me, "TypePeriode", CStr(typePeriode))
            slBase.defs.gDialogOptMgr.SetOption(Me, "du1", udPeriode1.StartDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "au1", udPeriode1.EndDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "du2", udPeriode2.StartDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "au2", udPeriode2.EndDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "du3", udPeriode3.StartDateStr)
            slBase.defs.gDialogOptMgr.SetOption(Me, "au3", udPeriode3.EndDateStr)
            For Each v As colMenu In [Enum].GetValues(GetType(colMenu))
                slBase.defs.gDialogOptMgr.SetOption(Me, v.ToString, Me.colGroupValues(v).ToString)
            Next
        End If
    End Sub
    Protected Overrides Sub LoadDialogOptions()
        If typeReq = typeReqEnum.Objectif Then
            ' The checkbox is restored before the mode radios, because checking a radio runs
            ' SetTypePeriode, which reads the checkbox to enable the third range.
            slBase.defs.gDialogOptMgr.GetOption(Me, chkOnlyTwoPeriods, False)
            Dim typePer As nbrPeriodEnum = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "TypePeriode", "1"), nbrPeriodEnum)
            Select Case typePer
                Case nbrPeriodEnum.Year
                    rbAnnee.Checked = True
                Case nbrPeriodEnum.Dates
                    rbPeriodes.Checked = True
            End Select
            ' Missing dates default to today, as short date strings.
            udPeriode1.StartDate(slBase.defs.gDialogOptMgr.GetOption(Me, "du1", Now.ToShortDateString))
            udPeriode1.EndDate(slBase.defs.gDialogOptMgr.GetOption(Me, "au1", Now.ToShortDateString))
            udPeriode2.StartDate(slBase.defs.gDialogOptMgr.GetOption(Me, "du2", Now.ToShortDateString))
            udPeriode2.EndDate(slBase.defs.gDialogOptMgr.GetOption(Me, "au2", Now.ToShortDateString))
            udPeriode3.StartDate(slBase.defs.gDialogOptMgr.GetOption(Me, "du3", Now.ToShortDateString))
            udPeriode3.EndDate(slBase.defs.gDialogOptMgr.GetOption(Me, "au3", Now.ToShortDateString))
            For Each v As colMenu In [Enum].GetValues(GetType(colMenu))
                ' Column flags missing from the saved options default to True, so every column
                ' group is shown the first time.
                colGroupValues(v) = CType(slBase.defs.gDialogOptMgr.GetOption(Me, v.ToString, "True"), Boolean)
            Next
            ' Each menu entry starts in its restored state. PrepareGrid2 then builds the grid once
            ' with all restored options in place.
            AddColMenu("Marge", colMenu.marge, colGroupValues(colMenu.marge))
            AddColMenu("Taux marge", colMenu.tauxMarge, colGroupValues(colMenu.tauxMarge))
            AddColMenu("Objectifs", colMenu.objectif, colGroupValues(colMenu.objectif))
            AddColMenu("Passages", colMenu.passage, colGroupValues(colMenu.passage))
            AddColMenu("Tx transformation", colMenu.txTransfo, colGroupValues(colMenu.txTransfo))
            AddColMenu("Nbr. pièces", colMenu.nbrPieces, colGroupValues(colMenu.nbrPieces))
            AddColMenu("Nbr. ventes", colMenu.nbrVentes, colGroupValues(colMenu.nbrVentes))
            AddColMenu("Pièces/vente", colMenu.nbrPcVt, colGroupValues(colMenu.nbrPcVt))
            AddColMenu("Panier moy.", colMenu.panMoy, colGroupValues(colMenu.panMoy))
            AddColMenu("Nbr. jours", colMenu.nbrJour, colGroupValues(colMenu.nbrJour))
            PrepareGrid2()
        End If
    End Sub
End Class
