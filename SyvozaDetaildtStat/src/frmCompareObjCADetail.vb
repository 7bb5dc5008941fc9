' Shows a store's sales objectives next to its actual revenue (C.A.), either month by month for a
' year or day by day for a month, with the difference and the ratio between them. The constructor
' chooses the column set and ShowDialog chooses the data views, so both must agree on the period
' type before the base form calls FillGrid. FillGrid first builds a zero-filled row for every
' period and then writes in the objective and revenue rows found for the store. A cumulative
' checkbox turns the shown columns into running totals in place, and a monthly row can be zoomed
' into a daily form for that month.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports C1.Win.C1FlexGrid
Imports C1.Data

Public Class frmCompareObjCADetail
    Inherits Syvoza.slBaseGrid.frmBaseGrid

    ''' <summary>
    ''' Entries are read by position, so their order must stay in step with the colDef enum:
    ''' Periode, PeriodeCumul, Objectif, NbJourObj, CA, NbJourCA, HasComment, Comment, Difference,
    ''' Pourcent.
    ''' </summary>
    Private colListMois As New List(Of cGridColDesc) From {
        New cGridColDesc("Mois", GetType(DateTime), "MMMM"),
        New cGridColDesc("Mois", cGridColDesc.gridColType.GridColText, 1),
        New cGridColDesc("Montant", cGridColDesc.gridColType.GridColCurrency, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.GridColNumber, 2),
        New cGridColDesc("Montant", cGridColDesc.gridColType.GridColCurrency, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.GridColNumber, 2),
        New cGridColDesc("Obs", cGridColDesc.gridColType.GridColBool, 1),
        New cGridColDesc("Commentaire", cGridColDesc.gridColType.GridColText, 1),
        New cGridColDesc("C.A. - Obj.", cGridColDesc.gridColType.GridColCurrency, 2),
        New cGridColDesc("%", cGridColDesc.gridColType.GridColPercent)
      }
    Private colListJour As New List(Of cGridColDesc) From {
      New cGridColDesc("Jour", GetType(DateTime), "dddd d"),
      New cGridColDesc("Jours", cGridColDesc.gridColType.GridColText, 1),
      New cGridColDesc("Montant", cGridColDesc.gridColType.GridColCurrency, 2),
      New cGridColDesc("Nb. jours", cGridColDesc.gridColType.GridColNumber, 3),
      New cGridColDesc("Montant", cGridColDesc.gridColType.GridColCurrency, 2),
      New cGridColDesc("Nb. jours", cGridColDesc.gridColType.GridColNumber, 3),
      New cGridColDesc("Obs", cGridColDesc.gridColType.GridColHDI),
      New cGridColDesc("Commentaire", cGridColDesc.gridColType.GridColText, 1),
      New cGridColDesc("C.A. - Obj.", cGridColDesc.gridColType.GridColCurrency, 2),
      New cGridColDesc("%", cGridColDesc.gridColType.GridColPercent)
    }

    ''' <summary>
    ''' Two fixed rows are used: row 0 holds the merged group captions set in PrepareGrid, and row 1
    ''' holds the column headers. Sorting is off because FillGrid places values by row index and the
    ''' cumulative sums depend on row order.
    ''' </summary>
    Sub New(ByVal typePeriode As TypePeriodeEnum)
      InitializeComponent()
      szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
      Me.typePeriode = typePeriode
      If typePeriode = TypePeriodeEnum.PeriodeMois Then
        ColList = colListMois
      Else
        ColList = colListJour
      End If
      AddAverageCol(9, 4, 2)
      fixedRows = 2
      fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
    End Sub

    Protected Overrides Sub PrepareGrid()
      Dim r As Row
      MyBase.PrepareGrid()
      r = fgResult.Rows(0)
      r.AllowMerging = True
      r.Height = fgResult.Rows.DefaultSize * 2
      r.TextAlign = TextAlignEnum.CenterCenter
      r.Style.Font = New Drawing.Font(r.Style.Font, FontStyle.Bold)
      ' Writing the same caption into every cell of a range, with merging allowed on row 0, makes
      ' it show as a single header over that group of columns.
      With fgResult.GetCellRange(0, colDef.Objectif, 0, colDef.NbJourObj)
        .Data = "Objectif"
      End With
      With fgResult.GetCellRange(0, colDef.CA, 0, colDef.Comment)
        .Data = "C.A."
      End With
      With fgResult.GetCellRange(0, colDef.Difference, 0, colDef.Pourcent)
        .Data = "Comparaison"
      End With
    End Sub

    ''' <summary>
    ''' Table view names and titles are set here, so this overload must be used rather than the base
    ''' ShowDialog. When dateFin has a value, the daily label shows the explicit range instead of
    ''' the month name.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal periode As Date, ByVal nomMag As String, ByVal idMag As Integer) As System.Windows.Forms.DialogResult
      dateDebut = periode
      Me.idMag = idMag
      lblNomMag.Text = nomMag
      SetIcon(My.Resources.CA_Obj_16)
      If typePeriode = TypePeriodeEnum.PeriodeMois Then
        dvStatObj.TableViewName = "StatObjMois"
        dvStatCA.TableViewName = "StatCAMois"
        Me.Text = "Comparaison objectifs / C.A. - Détail mensuel"
        lblShowPeriode.Text = "Année " & periode.Year
      Else
        dvStatObj.TableViewName = "StatObjJour"
        dvStatCA.TableViewName = "StatCAJour"
        Me.Text = "Comparaison objectifs / C.A. - Détail par jour"
        ' A Date compared to Nothing tests for its default value, so an unset dateFin means a
        ' whole month is shown.
        If Me.dateFin = Nothing Then
          lblShowPeriode.Text = "Mois de " & periode.ToString("MMMM yyyy")
        Else
          lblShowPeriode.Text = "du " & periode.ToShortDateString & " au " & Me.dateFin.ToShortDateString
        End If
      End If
      Return MyBase.ShowDialog()
    End Function

    Public Shadows Enum colDef As Integer
      Periode
      PeriodeCumul
      Objectif
      NbJourObj
      CA
      NbJourCA
      HasComment
      Comment
      Difference
      Pourcent
      lastCol
    End Enum

    ''' <summary>
    ''' Every period gets a row first, so days or months with no data still show zeros. Each data
    ''' row's Periode then picks its grid row as Periode + 1. With the two fixed rows, a Periode of
    ''' 1 lands on the first data row.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
      Dim objDayRow As C1DataRow
      Dim currRow As Row
      Dim filterConds As New C1.Data.FilterConditions
      Dim nbRows As Integer
      Dim i As Integer

      nbRows = EmptyGrid()

      ' The stored date range is refreshed only when no explicit end date was given.
      If dateFin = Nothing Then
        SavePeriode()
      End If

      filterConds.Add(New C1.Data.FilterCondition(DSStatObjCA, dvStatObj.TableViewName, "idMag = " & idMag))
      filterConds.Add(New C1.Data.FilterCondition(DSStatObjCA, dvStatCA.TableViewName, "idMag = " & idMag))

      DSStatObjCA.Clear()
      DSStatObjCA.Fill(filterConds, False)

      For i = 0 To dvStatObj.Count - 1
        objDayRow = dvStatObj(i)
        fgResult(CInt(objDayRow("Periode")) + 1, colDef.Objectif) = objDayRow("CA")
        If typePeriode = TypePeriodeEnum.PeriodeMois Then
          fgResult(CInt(objDayRow("Periode")) + 1, colDef.NbJourObj) = objDayRow("NbJour")
        End If
      Next
      For i = 0 To dvStatCA.Count - 1
        objDayRow = dvStatCA(i)
        fgResult(CInt(objDayRow("Periode")) + 1, colDef.CA) = objDayRow("CA")
        If typePeriode = TypePeriodeEnum.PeriodeMois Then
          fgResult(CInt(objDayRow("Periode")) + 1, colDef.NbJourCA) = objDayRow("NbJour")
        Else
          ' In daily mode, an empty comment string marks the Obs cell as false, and MouseEnterCell
          ' uses that flag to decide whether to show a tooltip.
          fgResult(CInt(objDayRow("Periode")) + 1, colDef.HasComment) = objDayRow("Commentaire").ToString.Length <> 0
          fgResult(CInt(objDayRow("Periode")) + 1, colDef.Comment) = objDayRow("Commentaire")
        End If
      Next
      ' Data rows run from row 2 to row nbRows + 1. Pourcent is a ratio, not a multiple of 100: a
      ' revenue of 1500 against an objective of 1200 gives 1.25, and a zero objective gives 0
      ' instead of dividing by zero.
      For i = 1 To nbRows
        currRow = fgResult.Rows(i + 1)
        currRow(colDef.Difference) = Math.Round(CDbl(currRow(colDef.CA)) - CDbl(currRow(colDef.Objectif)), 2)
        currRow(colDef.Pourcent) = If(CDbl(currRow(colDef.Objectif)) <> 0, Math.Round(CDbl(currRow(colDef.CA)) / CDbl(currRow(colDef.Objectif)), 2), 0.0)
      Next

      Return nbRows
    End Function

    ''' <summary>
    ''' Rows above firstDataRow are headers, so they never get a tooltip. Clearing the tooltip on
    ''' other cells stops an earlier comment from staying on screen.
    ''' </summary>
    Protected Overrides Sub MouseEnterCell(row As Integer, col As Integer)
      If row >= firstDataRow AndAlso CBool(fgResult(row, colDef.HasComment)) Then
        tTip.SetToolTip(fgResult, CStr(fgResult(row, colDef.Comment)))
      Else
        tTip.SetToolTip(fgResult, String.Empty)
      End If
    End Sub

    ''' <summary>
    ''' Returns the number of data rows. Monthly mode always gives 12, dated the first of each month
    ''' of dateDebut's year. Daily mode gives one row per day of dateDebut's month, for example 29
    ''' for February 2024. The day-count columns are zeroed only in monthly mode.
    ''' </summary>
    Private Function EmptyGrid() As Integer
      Dim nbRows As Integer

      If typePeriode = TypePeriodeEnum.PeriodeMois Then
        nbRows = 12
        For i As Integer = 1 To nbRows
          With fgResult.Rows.Add()
            .Item(colDef.Periode) = New Date(dateDebut.Year, i, 1)
            .Item(colDef.Objectif) = 0
            .Item(colDef.NbJourObj) = 0
            .Item(colDef.CA) = 0
            .Item(colDef.NbJourCA) = 0
            .Item(colDef.Difference) = 0
            .Item(colDef.Pourcent) = 0
          End With
        Next
      Else
        Dim currDay As Date

        currDay = New Date(dateDebut.Year, dateDebut.Month, 1)
        nbRows = Date.DaysInMonth(dateDebut.Year, dateDebut.Month)
        For i As Integer = 1 To nbRows
          With fgResult.Rows.Add()
            .Item(colDef.Periode) = currDay
            .Item(colDef.Objectif) = 0
            .Item(colDef.CA) = 0
            .Item(colDef.Difference) = 0
            .Item(colDef.Pourcent) = 0
          End With
          currDay = currDay.AddDays(1)
        Next

      End If

      Return nbRows
    End Function

    ''' <summary>
    ''' Monthly mode stores 1 January to 31 December of dateDebut's year. Daily mode stores the
    ''' first to the last day of dateDebut's month.
    ''' </summary>
    Private Sub SavePeriode()
      If typePeriode = TypePeriodeEnum.PeriodeMois Then
        Utils.StoreDateRange(New Date(dateDebut.Year, 1, 1), New DateTime(dateDebut.Year, 12, 31))
      Else
        Utils.StoreDateRange(New Date(dateDebut.Year, dateDebut.Month, 1), slTools.cTools.LastDayOfMonth(dateDebut))
      End If
    End Sub

    ''' <summary>
    ''' Only monthly rows can be zoomed. The row's month date opens a daily form for the same store.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
      If typePeriode <> TypePeriodeEnum.PeriodeJour Then
        Using frm As New frmCompareObjCADetail(TypePeriodeEnum.PeriodeJour)
          frm.ShowDialog(CDate(CStr(gridRow(colDef.Periode))), lblNomMag.Text, idMag)
        End Using
      End If
    End Sub
    Protected Overrides Function GetTextReportHeader() As String
      Dim result As String

      result = Me.Text
      If chkCumul.Checked Then
        result &= " cumulé."
      End If
      result &= vbNewLine & "Magasin : " & lblNomMag.Text & ". Période:" & lblShowPeriode.Text
      Return result
    End Function

    ''' <summary>
    ''' The sums overwrite the grid values in place. Unchecking therefore does not undo them; it
    ''' goes through ProcessStartSearch instead. Difference can be summed directly, since a running
    ''' sum of CA minus Objectif equals the summed CA minus the summed Objectif. Pourcent cannot be
    ''' summed, so it is recomputed from the summed columns.
    ''' </summary>
    Private Sub HandleCumul()
      If chkCumul.Checked Then
        fgResult.BeginUpdate()
        CumulColonne(colDef.CA)
        CumulColonne(colDef.Objectif)
        CumulColonne(colDef.Difference)
        If typePeriode = TypePeriodeEnum.PeriodeMois Then
          CumulColonne(colDef.NbJourCA)
          CumulColonne(colDef.NbJourObj)
        End If

        For i As Integer = firstDataRow To lastDataRow
          If typePeriode = TypePeriodeEnum.PeriodeMois Then
            fgResult(i, colDef.PeriodeCumul) = CDate(fgResult(firstDataRow, colDef.Periode)).ToString("MMMM") & "->" & CDate(fgResult(i, colDef.Periode)).ToString("MMMM")
          Else
            ' Daily labels join the two dates using the default Date-to-string conversion, while
            ' monthly labels use month names only.
            fgResult(i, colDef.PeriodeCumul) = CDate(fgResult(firstDataRow, colDef.Periode)) & "->" & CDate(fgResult(i, colDef.Periode))
          End If
          fgResult(i, colDef.Pourcent) = If(CDbl(fgResult(i, colDef.Objectif)) <> 0, Math.Round(CDbl(fgResult(i, colDef.CA)) / CDbl(fgResult(i, colDef.Objectif)), 2), 0.0)
        Next
        fgResult.Cols(colDef.Periode).Visible = False
        fgResult.Cols(colDef.PeriodeCumul).Visible = True
        fgResult.AutoSizeCols()
        fgResult.EndUpdate()
      Else
        ProcessStartSearch()
        fgResult.Cols(colDef.Periode).Visible = True
        fgResult.Cols(colDef.PeriodeCumul).Visible = False
      End If
    End Sub

    ''' <summary>
    ''' Each row adds the previous row's value, which already holds its own running total, so row i
    ''' ends up as the sum from the first data row to i. For example, 100, 200, 50 becomes 100, 300,
    ''' 350.
    ''' </summary>
    Private Sub CumulColonne(ByVal col As Integer)
      For i As Integer = firstDataRow + 1 To lastDataRow
        fgResult(i, col) = CDbl(fgResult(i, col)) + CDbl(fgResult(i - 1, col))
      Next
    End Sub

    Private typePeriode As TypePeriodeEnum
    Private idMag As Integer
    Private dateDebut As Date
    ''' <summary>
    ''' Left at its default, it means a single calendar month. A caller can set it before ShowDialog
    ''' to show a "du … au …" label, and this also skips SavePeriode.
    ''' </summary>
    Public dateFin As DateTime = Nothing

    Private Sub chkCumul_CheckedChanged(sender As Object, e As EventArgs) Handles chkCumul.CheckedChanged
      HandleCumul()
    End Sub

  End Class
