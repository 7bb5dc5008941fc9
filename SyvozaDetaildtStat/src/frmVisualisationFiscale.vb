' Searches and shows fiscal closing totals for the selected stores. The result grid gets one row
' per stored total whose start date lies in the chosen range, at the day, month or year level
' picked by the radio buttons. The summary grid, fgExercice, gets one row per store with its
' perpetual, current-year and previous-year TTC totals. FillGrid runs both queries in one data
' context and turns them into lists before disposing it, then fills both grids. PreProcessSearch
' empties the summary grid before each search, and PostPrintGrid prints that grid after the result
' grid.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slBase
Public Class frmVisualisationFiscale
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Rows are written by colDef values, so the order of these descriptors must match colDef
    ''' position by position.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
          New cGridColDesc("Magasin", cGridColDesc.gridColType.colString),
          New cGridColDesc("Période", cGridColDesc.gridColType.colString),
          New cGridColDesc("Total TTC", cGridColDesc.gridColType.colMonetary),
          New cGridColDesc("TVA1", cGridColDesc.gridColType.colMonetary),
          New cGridColDesc("TVA2", cGridColDesc.gridColType.colMonetary),
          New cGridColDesc("TVA3", cGridColDesc.gridColType.colMonetary),
          New cGridColDesc("TVA4", cGridColDesc.gridColType.colMonetary),
          New cGridColDesc("TVA5", cGridColDesc.gridColType.colMonetary),
          New cGridColDesc("idMag", cGridColDesc.gridColType.colNumMulti, 1),
          New cGridColDesc("Date debut", cGridColDesc.gridColType.colDate, 1)
        }

    Public Sub New()

        InitializeComponent()
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        MyBase.ColList = myColList
        hasTotalRow = False
        ' Sorting is turned off, so rows stay in the order the query returns them: by store, then
        ' start date.
        fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        RequiredAccess = UserAccess.Admin
        SetIcon(My.Resources.ClotureFiscale_View_16)

    End Sub


    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()

        ' Keeps only the first row of the summary grid, so it starts with no data rows.
        fgExercice.Rows.Count = 1
    End Sub

    ''' <summary>
    ''' Column indexes into the result grid, in the same order as myColList.
    ''' </summary>
    Private Enum colDef
        nomMag
        strPeriode
        totalTTC
        totalTVA1
        totalTVA2
        totalTVA3
        totalTVA4
        totalTVA5
        idMag
        dateDebut
        lastCol
    End Enum

    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()

        Utils.SetGridVisualStyle(fgExercice)
    End Sub

    Protected Overrides Function PreProcessSearch() As Boolean
        ' FillGrid appends summary rows with Rows.Add, so without this truncation each search
        ' would stack its rows under those of the last one.
        fgExercice.Rows.Count = 1
        Return MyBase.PreProcessSearch
    End Function

    Protected Overrides Function FillGrid() As Integer
        Dim row As C1.Win.C1FlexGrid.Row
        Dim clotureFiscaleQuery As IEnumerable(Of TotalPeriode)
        Dim clotureExerciceQuery As IEnumerable(Of TotalPeriode)
        Dim TypePeriodeSearch As New TypePeriodeFiscale

        ' Only the database work is timed; filling the grids happens after EndDatabaseSearch.
        BeginDatabaseSearch()          'Démarre le compteur de temps de recherche

        Using db As New dcClotureDataContext(gDBConfigMgr.cxString)
            ' Any choice other than day or month falls through to the yearly period type.
            If rbJour.Checked = True Then
                TypePeriodeSearch = defs.TypePeriodeFiscale.Jour
            ElseIf rbMois.Checked = True Then
                TypePeriodeSearch = defs.TypePeriodeFiscale.Mois
            Else
                TypePeriodeSearch = defs.TypePeriodeFiscale.Annee
            End If

            ' The cumulative totals ignore the date range and keep only the perpetual,
            ' current-year and previous-year types. ToList runs the query now, since the data
            ' context is disposed at End Using.
            clotureExerciceQuery = (From t In db.TotalPeriodes
                                    Where gMagSelector.SelectedElemListOfInt.Contains(t.idMag) And
                                    (t.typePeriode = defs.TypePeriodeFiscale.AnnCourant OrElse t.typePeriode = defs.TypePeriodeFiscale.AnnPrecedent OrElse t.typePeriode = defs.TypePeriodeFiscale.Perpetuel)
                                    Select t).ToList()

            ' The date range is inclusive at both ends and tests only the start date of each
            ' period.
            clotureFiscaleQuery = (From t In db.TotalPeriodes
                                   Where gMagSelector.SelectedElemListOfInt.Contains(t.idMag) And
                                   t.dateDebut >= ucPeriode.StartDate And t.dateDebut <= ucPeriode.EndDate And t.typePeriode = CByte(TypePeriodeSearch)
                                   Order By t.idMag, t.dateDebut
                                   Select t).ToList()

        End Using

        EndDatabaseSearch()            'Arrête le compteur de temps de recherche

        ' Every selected store gets a summary row, even when it has no stored totals.
        For Each mag In gMagSelector.SelectedElemListOfInt
            row = fgExercice.Rows.Add

            row.Item(colDef.nomMag) = gMagSelector.ElemName(mag)

            '' Ajout des différentes périodes
            Dim totalsForMagasin = clotureExerciceQuery.Where(Function(t) t.idMag = mag)
            ' Here the indexes 1 to 3 are summary-grid columns (perpetual, current year, previous
            ' year), not colDef values.
            If totalsForMagasin.Count = 0 Then
                row.Item(1) = 0
                row.Item(2) = 0
                row.Item(3) = 0
            Else
                Dim tot0 = totalsForMagasin.FirstOrDefault(Function(x) x.typePeriode = defs.TypePeriodeFiscale.Perpetuel)
                Dim tot1 = totalsForMagasin.FirstOrDefault(Function(x) x.typePeriode = defs.TypePeriodeFiscale.AnnCourant)
                Dim tot2 = totalsForMagasin.FirstOrDefault(Function(x) x.typePeriode = defs.TypePeriodeFiscale.AnnPrecedent)
                ' Each missing type becomes 0 on its own: a store with only a current-year total
                ' shows 0, that total, 0.
                row.Item(1) = If(tot0 Is Nothing, 0, tot0.totalVenteTTC)
                row.Item(2) = If(tot1 Is Nothing, 0, tot1.totalVenteTTC)
                row.Item(3) = If(tot2 Is Nothing, 0, tot2.totalVenteTTC)
            End If
        Next
        fgExercice.AutoSizeCols()

        For Each tpr In clotureFiscaleQuery
            row = fgResult.Rows.Add
            row.Item(colDef.idMag) = tpr.idMag
            row.Item(colDef.nomMag) = gMagSelector.ElemName(tpr.idMag)
            row.Item(colDef.dateDebut) = tpr.dateDebut
            '' periode 
            Select Case tpr.typePeriode
                Case defs.TypePeriodeFiscale.Jour
                    row.Item(colDef.strPeriode) = tpr.dateDebut.ToShortDateString()
                Case defs.TypePeriodeFiscale.Mois
                    row.Item(colDef.strPeriode) = tpr.dateDebut.ToString("MM/yyyy")
                Case defs.TypePeriodeFiscale.Ann
                    row.Item(colDef.strPeriode) = tpr.dateDebut.ToString("yyyy")
            End Select
            row.Item(colDef.totalTTC) = tpr.totalVenteTTC
            row.Item(colDef.totalTVA1) = tpr.MontantTVA1
            row.Item(colDef.totalTVA2) = tpr.MontantTVA2
            row.Item(colDef.totalTVA3) = tpr.MontantTVA3
            row.Item(colDef.totalTVA4) = tpr.MontantTVA4
            row.Item(colDef.totalTVA5) = tpr.MontantTVA5

        Next

        ' The count covers only the result-grid rows, not the summary rows.
        Return clotureFiscaleQuery.Count
    End Function

    Protected Overrides Function GetTextReportHeader() As String
        Return "Clôtures fiscales"
    End Function

    Protected Overrides Sub PrepareHeaders()
        ' The store selector's title goes in the first header cell, and the date range goes in the
        ' row below it.
        Me.headerTable = cp.PrepareHeaderTable()
        cp.AddTableText(headerTable, 0, 0, gMagSelector.Title,
                        CGridPrinter.PrintStyleEnum.textTitle, True)
        headerTable.Cells(1, 0).Text = "Plage de date: " & ucPeriode.StartDateStr &
            " au " & ucPeriode.EndDateStr
    End Sub

    Protected Overrides Sub PostPrintGrid()
        ' After the result grid, the printout moves on six lines and adds the summary grid.
        cp.NewLine(6)
        cp.AddGrid(fgExercice, CGridPrinter.PrintGridPosition.pgpTop)
    End Sub
End Class
