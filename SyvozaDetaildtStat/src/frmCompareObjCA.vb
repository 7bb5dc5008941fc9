' Builds a search form that compares each selected store's sales objective with its actual revenue
' over a chosen period. The constructor fixes the column layout, and PrepareGrid formats a merged
' group-title row above the column captions. FillGrid loads the data, adds one zeroed row per
' selected store, writes in the objective and revenue figures by store id, and then derives the
' difference and ratio. ZoomGrid opens a detail dialog for the row's store, but only for monthly
' or daily periods.
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid.UserControls
Imports Syvoza.slCommun
Imports Syvoza.slBase.defs
Imports Syvoza.Detail.dtStat.frmCompareObjCA.colDef

Public Class frmCompareObjCA
    Inherits slBaseGrid.frmBaseRech

#Region "Constructor"
    Sub New()
        ' Appel requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' Sorting is turned off below. FillGrid's last loop reads grid rows by position and
        ' assumes they follow the store-selection order.
        canSaveRequest = False

        ColList = myColList

        AddAverageCol(colDef.Pourcent, colDef.CA, 2)
        ' Two fixed rows: row 0 holds the merged group titles. FillGrid starts its id search and
        ' its positional reads after these rows.
        fixedRows = 2
        fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        RequiredAccess = slBase.UserAccess.Access_Restricted2
    End Sub
#End Region

#Region "enum"
    ''' <summary>
    ''' Column indices into the grid. They must stay in the same order as the entries of myColList.
    ''' </summary>
    Enum colDef
        idMag = 0
        nomMag
        Objectif
        NbJourObj
        CA
        NbJourCA
        Difference
        Pourcent
        lastCol
    End Enum

    ''' <summary>
    ''' One descriptor per colDef value before lastCol, in enum order. The Objectif and CA groups
    ''' reuse the same captions; only the row-0 titles tell them apart.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From _
        {New cGridColDesc("IdMag", cGridColDesc.gridColType.Colused, 1),
        New cGridColDesc("Magasin", cGridColDesc.gridColType.charCol),
        New cGridColDesc("Montant", cGridColDesc.gridColType.numCol, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.Colused, 2),
        New cGridColDesc("Montant", cGridColDesc.gridColType.numCol, 2),
        New cGridColDesc("Nb. jours", cGridColDesc.gridColType.Colused, 2),
        New cGridColDesc("C.A. - Obj.", cGridColDesc.gridColType.numCol, 2),
        New cGridColDesc("%", cGridColDesc.gridColType.floatCol)}
#End Region

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        Dim myRow As C1.Win.C1FlexGrid.Row
        myRow = fgResult.Rows(0)
        myRow.AllowMerging = True
        ' Row 0 is made double height and merge-enabled so that equal adjacent titles from
        ' SetHeaderText display as one centred cell.
        myRow.Height = fgResult.Rows.DefaultSize * 2
        myRow.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        myRow.Style.Font = New Font(myRow.Style.Font, FontStyle.Bold)

        Call SetHeaderText()

        fgResult.AutoSizeCols()
    End Sub

    Private Sub SetHeaderText()
        Dim CellRange As C1.Win.C1FlexGrid.CellRange
        ' Each range spans the two columns of a group. Both cells get the same text, which lets
        ' row merging show a single title across them.
        CellRange = fgResult.GetCellRange(0, colDef.Objectif, 0, colDef.NbJourObj)
        CellRange.Data = "Objectif "

        CellRange = fgResult.GetCellRange(0, colDef.CA, 0, colDef.NbJourCA)
        CellRange.Data = "Chiffre d'affaire "

        CellRange = fgResult.GetCellRange(0, colDef.Difference, 0, colDef.Pourcent)
        CellRange.Data = "Comparaison"
    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        SetIcon(My.Resources.CA_Obj_16)
    End Sub

    Protected Overrides Function FillGrid() As Integer

        ' Holds the grid row index that FindRow returns for a store id.
        Dim nRow As Integer
        Dim myRow As C1.Data.C1DataRow

        ' Rewrites the group titles before each search, then saves the period and refreshes the
        ' dataset.
        Call SetHeaderText()
        ucSelectPeriode1.SavePeriode()
        BeginDatabaseSearch()
        DSStatObjCA.Clear()
        DSStatObjCA.Fill()
        EndDatabaseSearch()

        Dim gridRow As C1.Win.C1FlexGrid.Row
        Dim MagSelected As C1.Data.C1DataView
        MagSelected = gMagSelector.SelectedElemList
        Dim i As Integer
        ' Seeds one row per selected store with zeros, so a store with no objective or revenue
        ' data still shows 0 in those columns.
        For i = 0 To MagSelected.Count - 1
            myRow = MagSelected.Item(i)
            gridRow = fgResult.Rows.Add
            gridRow(colDef.idMag) = myRow("id")
            gridRow(colDef.nomMag) = myRow("raison_sociale")
            gridRow(colDef.Objectif) = 0
            gridRow(colDef.NbJourObj) = 0
            gridRow(colDef.CA) = 0
            gridRow(colDef.NbJourCA) = 0
            gridRow(colDef.Difference) = 0
        Next

        ' When both views are empty, the Difference column stays at its seeded 0 and the Pourcent
        ' column is left unset.
        If dvStatObj.Count <> 0 Or dvStatCA.Count <> 0 Then
            Dim j As Integer
            Dim Index As Integer
            For j = 0 To dvStatObj.Count - 1
                StepProgressBar(j / dvStatObj.Count)
                myRow = dvStatObj.Item(j)
                Index = CInt(myRow("id"))
                ' Locates the store's row by matching its id in the idMag column, searching only
                ' below the fixed rows.
                nRow = fgResult.FindRow(CStr(Index), fixedRows, colDef.idMag, True, True, False)
                fgResult(nRow, colDef.Objectif) = myRow("CA")
                fgResult(nRow, colDef.NbJourObj) = myRow("NbJour")
            Next
            For j = 0 To dvStatCA.Count - 1
                StepProgressBar(j / dvStatCA.Count)
                myRow = dvStatCA.Item(j)
                Index = CInt(myRow("id"))
                nRow = fgResult.FindRow(CStr(Index), fixedRows, colDef.idMag, True, True, False)
                fgResult(nRow, colDef.CA) = myRow("CA")
                fgResult(nRow, colDef.NbJourCA) = myRow("NbJour")
            Next
            For i = 0 To MagSelected.Count - 1
                StepProgressBar(i / MagSelected.Count)
                gridRow = fgResult.Rows(i + fixedRows)
                gridRow(colDef.Difference) = Math.Round(CDbl(gridRow(colDef.CA)) - CDbl(gridRow(colDef.Objectif)), 2)
                ' The result is a ratio, not a percentage. For example, revenue 1200 against an
                ' objective of 1000 gives 1.2, and the difference is 200. A zero objective gives 0
                ' to avoid dividing by zero.
                gridRow(colDef.Pourcent) = If(CDbl(gridRow(colDef.Objectif)) <> 0, Math.Round(CDbl(gridRow(colDef.CA)) / CDbl(gridRow(colDef.Objectif)), 2), 0)
            Next
        End If
        ' Returns the number of store rows added.
        Return MagSelected.Count
    End Function

    Protected Overrides Sub PrepareHeaders()
        headerTable = cp.PrepareHeaderTable()

        headerTable.Cells(0, 0).Text = "Magasins: " & gMagSelector.Title
        headerTable.Cells(1, 0).Text = "Plage de date: " & ucSelectPeriode1.valuePeriode
    End Sub

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        ' Only monthly and daily periods open the detail dialog. The dialog receives the period
        ' start date plus the row's store name and id. The other period types do nothing.
        Select Case ucSelectPeriode1.typePeriode
            Case TypePeriodeEnum.ptTotal
            Case TypePeriodeEnum.ptMois
                Using myFrm As New frmCompareObjCADetail(TypePeriodeEnum.ptMois)
                    myFrm.ShowDialog(ucSelectPeriode1.dateDeb, CStr(gridRow(nomMag)), CInt(gridRow(idMag)))
                End Using
            Case TypePeriodeEnum.ptJour
                Using myFrm As New frmCompareObjCADetail(TypePeriodeEnum.ptJour)
                    myFrm.ShowDialog(ucSelectPeriode1.dateDeb, CStr(gridRow(nomMag)), CInt(gridRow(idMag)))
                End Using
            Case TypePeriodeEnum.ptWeek

            Case TypePeriodeEnum.ptQuinz

            Case TypePeriodeEnum.ptWeekEnd

        End Select
    End Sub

    Private Sub ucSelectPeriode1_FilterChanged() Handles ucSelectPeriode1.FilterChanged
        ' A period change disables the action buttons, so the grid still showing the old period's
        ' figures cannot be acted on until a new search.
        EnableActionButtons(False)
    End Sub
End Class
