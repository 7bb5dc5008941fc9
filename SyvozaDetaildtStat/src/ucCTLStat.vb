' Shows quantities from purchase, sales and stock statistics views in a C1FlexGrid, on top of the
' ucCTL base control. SetDVData stores the three views and SetData builds the store list and picks
' the reference view; RefreshControlModel or RefreshControlArticle then picks the grid axes, loads
' gridData from every view and writes one mode's quantities into fgDetail. modeConsult is shared
' state: it decides which quantity RefreshGrid, CellSelectionInfo and the info panel read, and
' ChangeDisplayMode switches it without reloading data. SetCompareMode and EndCompareMode toggle
' printCompareMode, which rebuilds fgDetail as a tree with one sub-block per data kind for
' printing.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid.Util
Imports Syvoza.slStVt

''' <summary>
''' The edit hooks of the base control are overridden as empty methods, so this grid is read-only
''' and double-click only raises ZoomArticle.
''' </summary>
Public Class ucCTLStat
    Inherits slStVt.ucCTL

    ''' <summary>
    ''' Purchase statistics view, assigned by SetDVData; it must be set before SetData,
    ''' RefreshControlModel or FillGridData2 run, because they read it directly.
    ''' </summary>
    Private dvStatA As C1.Data.C1DataView
    ''' <summary>
    ''' Sales statistics view, assigned by SetDVData and read like dvStatA.
    ''' </summary>
    Private dvStatV As C1.Data.C1DataView
    ''' <summary>
    ''' Stock view, assigned by SetDVData; it is also searched by CellSelectionInfo in STOCK mode.
    ''' </summary>
    Private dvStock As C1.Data.C1DataView

    Private curTypeStat As slCommun.defs.TypeStatEnum
    ''' <summary>
    ''' Chosen in SetData: dvStatA for ACHAT and MIXTE_ACHAT, dvStatV for the other types;
    ''' PrintModeleHeader reads its first row.
    ''' </summary>
    Private dvReference As C1.Data.C1DataView '1 seule vue est utilisée pour l'exportation des datarows

    ''' <summary>
    ''' Quantity currently shown. SetData starts it at ACHAT or VENTE, and RefreshGrid in compare
    ''' mode cycles it per block and then sets it back to the primary mode.
    ''' </summary>
    Private modeConsult As ModeConsultStatEnum
    '-------------------------------------------------------------

    'Evenements

    ' ZOOM SUR GMS
    Public Event ZoomArticle(ByVal idArt As Long)

    ''' <summary>
    ''' Set to True by RefreshControlModel when more than one store is listed; nothing in this class
    ''' sets it back to False.
    ''' </summary>
    Friend Property CanChangeGrouping As Boolean

    ''' <summary>
    ''' Only stores the references; the grid is not rebuilt until RefreshControlModel or
    ''' RefreshControlArticle is called.
    ''' </summary>
    Public Sub SetDVData(ByVal dvSto As C1.Data.C1DataView, ByVal dvStaA As C1.Data.C1DataView, ByVal dvStaV As C1.Data.C1DataView)

        dvStock = dvSto
        dvStatA = dvStaA
        dvStatV = dvStaV

    End Sub

    ''' <summary>
    ''' Stores idMod and the statistic type, builds slMag from the store selector (filtered or full
    ''' list) and saves the store count in nbElemCTL(CTL.MAG), which RefreshControlModel tests to
    ''' choose a layout.
    ''' </summary>
    Public Sub SetData(ByVal typestat As slCommun.defs.TypeStatEnum, ByVal idMod As Integer, ByVal useFilteredMag As Boolean)
        MyBase.SetData()
        Me.idMod = idMod
        Me.curTypeStat = typestat
        Dim dv As C1.Data.C1DataView
        If useFilteredMag Then
            dv = slCommun.defs.gMagSelector.SelectedElemList()
        Else
            dv = slCommun.defs.gMagSelector.ElemList
        End If

        ' Both mixed types follow their first half: MIXTE_ACHAT reads dvStatA in ACHAT mode, and
        ' MIXTE_VENTE reads dvStatV in VENTE mode.
        If typestat = slCommun.defs.TypeStatEnum.ACHAT Or typestat = slCommun.defs.TypeStatEnum.MIXTE_ACHAT Then
            dvReference = dvStatA
            modeConsult = ModeConsultStatEnum.ACHAT
        Else
            dvReference = dvStatV
            modeConsult = ModeConsultStatEnum.VENTE
        End If

        ' A new list object on each call, so stores from an earlier SetData are not kept.
        slMag = New slStVt.cInfoListDestBon
        nbElemCTL(CTL.MAG) = slStVt.ucCTL.FillCTLList(dv, slMag, "id", "raison_sociale")

    End Sub

    ''' <summary>
    ''' Chooses the four axes from the size and store counts, loads gridData and paints it. isCTL is
    ''' an output: False when there is at most one size, True otherwise. Example: 1 size, 3 stores,
    ''' groupByMag False gives ARTICLE, COUL, LONG, MAG and sets CanChangeGrouping.
    ''' </summary>
    Public Sub RefreshControlModel(ByRef isCTL As Boolean, Optional ByVal groupByMag As Boolean = False)

        DefineStyles()
        PrepareTailLong()

        ' Colours are gathered from the stock, purchase and sales views together, keyed on idCoul
        ' with couleur as label.
        nbElemCTL(CTL.COUL) = slStVt.ucCTL.FillAndSortCTLList(dvStock, dvStatA, dvStatV, slCoul, "idCoul", "couleur")

        ' With one size or none there is no size axis, so articles take the first axis instead of
        ' colours.
        If nbElemCTL(CTL.TAIL) <= 1 Then
            If nbElemCTL(CTL.MAG) <= 1 Then
                RefreshControlLayout(CTLDataType.CTL_ARTICLE, CTLDataType.CTL_COUL, CTLDataType.CTL_LONG, CTLDataType.CTL_NONE)
            Else
                ' Regrouping only makes sense with several stores, so it is offered only in this
                ' branch.
                CanChangeGrouping = True
                If groupByMag Then
                    RefreshControlLayout(CTLDataType.CTL_ARTICLE, CTLDataType.CTL_MAG, _
                                         CTLDataType.CTL_LONG, CTLDataType.CTL_COUL)

                Else
                    RefreshControlLayout(CTLDataType.CTL_ARTICLE, CTLDataType.CTL_COUL, _
                                         CTLDataType.CTL_LONG, CTLDataType.CTL_MAG)
                End If
            End If
            isCTL = False
        Else
            If nbElemCTL(CTL.MAG) <= 1 Then
                RefreshControlLayout(CTLDataType.CTL_COUL, CTLDataType.CTL_TAIL, _
                                     CTLDataType.CTL_LONG, CTLDataType.CTL_NONE)
            Else
                CanChangeGrouping = True
                If groupByMag Then
                    RefreshControlLayout(CTLDataType.CTL_COUL, CTLDataType.CTL_MAG, _
                                         CTLDataType.CTL_LONG, CTLDataType.CTL_TAIL)

                Else
                    RefreshControlLayout(CTLDataType.CTL_COUL, CTLDataType.CTL_TAIL, _
                                     CTLDataType.CTL_LONG, CTLDataType.CTL_MAG)
                End If
            End If


            isCTL = True
        End If
        ' FillGridData must run before RefreshGrid, because RefreshGrid only copies values already
        ' held in gridData.
        FillGridData()
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Layout with articles, stores and lengths only. Colour and size counts are forced to 0, so
    ''' PrepareGrids takes its article-row path.
    ''' </summary>
    Public Sub RefreshControlArticle()

        DefineStyles()
        PrepareTail()

        nbElemCTL(CTL.COUL) = 0
        nbElemCTL(CTL.TAIL) = 0

        RefreshControlLayout(CTLDataType.CTL_ARTICLE, CTLDataType.CTL_MAG, _
                             CTLDataType.CTL_LONG, CTLDataType.CTL_NONE)

        FillGridData()
        RefreshGrid()

    End Sub


    ''' <summary>
    ''' The +2 matches the offset that HandleDoubleClick and CellSelectionInfo subtract; a size at
    ''' position 0 is shown in column 2, row 2.
    ''' </summary>
    Public Sub SelectCell(ByVal idTail As Integer)
        MyBase.SelectCell(2, slTail.GetPosFromId(idTail) + 2)
    End Sub


    ''' <summary>
    ''' Only the displayed quantity changes; gridData is not reloaded, so switching between
    ''' purchase, sales and stock is a repaint.
    ''' </summary>
    Friend Sub ChangeDisplayMode(ByVal modeConsult As ModeConsultStatEnum)

        Me.modeConsult = modeConsult
        RefreshGrid()
        RefreshInfoPanel(fgDetail.Row, fgDetail.Col)
    End Sub

    ''' <summary>
    ''' Left empty: the grid is read-only, so hidden-cell and cell-change notifications have nothing
    ''' to update.
    ''' </summary>
    Protected Overrides Sub ProcessCellHiddenChange(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)
    End Sub

    Protected Overrides Sub CreateArticles(ByVal row As Integer, ByVal col As Integer)
    End Sub

    Protected Overrides Sub ProcessCellChange(ByVal row As Integer, ByVal col As Integer)
    End Sub

    ''' <summary>
    ''' The loop starts at fixedCols - 1, so the column just before the first data column also gets
    ''' the quantity type and format.
    ''' </summary>
    Protected Overrides Sub SetColFormat()

        For i As Integer = fixedCols - 1 To fgDetail.Cols.Count - 1
            fgDetail.Cols(i).DataType = slCommun.defs.gGlobalOptions.QttType
            fgDetail.Cols(i).Format = slCommun.defs.gGlobalOptions.QttStringFormat
        Next

    End Sub

    '---------------------------------------------------------------------
    Private Sub FillGridData()
        '-------------------------------------------------------------


        Select Case curTypeStat
            ' Each type loads its primary view first with isFirst True, which replaces any element
            ' from an earlier fill. Later views add their figures to those elements or create new
            ' ones.
            Case slCommun.defs.TypeStatEnum.ACHAT
                FillGridData2(ModeConsultStatEnum.ACHAT, True)
                FillGridData2(ModeConsultStatEnum.STOCK, False)

            Case slCommun.defs.TypeStatEnum.VENTE
                FillGridData2(ModeConsultStatEnum.VENTE, True)
                FillGridData2(ModeConsultStatEnum.STOCK, False)

            Case slCommun.defs.TypeStatEnum.MIXTE_ACHAT
                FillGridData2(ModeConsultStatEnum.ACHAT, True)
                FillGridData2(ModeConsultStatEnum.VENTE, False)
                FillGridData2(ModeConsultStatEnum.STOCK, False)

            Case slCommun.defs.TypeStatEnum.MIXTE_VENTE

                FillGridData2(ModeConsultStatEnum.VENTE, True)
                FillGridData2(ModeConsultStatEnum.ACHAT, False)
                FillGridData2(ModeConsultStatEnum.STOCK, False)


        End Select

        ' Turned off after each load, because the grid only displays statistics.
        AllowEdit(False)

    End Sub

    ''' <summary>
    ''' Loads one view into gridData. The isFirst flag decides whether a cell's element is replaced
    ''' or merged.
    ''' </summary>
    Private Sub FillGridData2(ByVal dataType As ModeConsultStatEnum, ByVal isFirst As Boolean)

        '-------------------------------------------------------------
        Dim dv As C1.Data.C1DataView = Nothing
        Dim l, lMag, lCoul, lTail As Integer
        Dim dr As C1.Data.C1DataRow
        Dim gElem As cGridElemStat

        Select Case dataType
            Case ModeConsultStatEnum.ACHAT
                dv = dvStatA

            Case ModeConsultStatEnum.VENTE
                dv = dvStatV
            Case ModeConsultStatEnum.STOCK
                dv = dvStock
        End Select

        For l = 0 To dv.Count - 1


            dr = dv(l)

            ' Rows that GetTableIndexesFromId cannot place are skipped.
            If GetTableIndexesFromId(dr, lMag, lCoul, lTail) Then

                If Not isFirst Then

                    ' if there is a previous value only keep the dr fields values
                    If lMag >= 0 And lCoul >= 0 Then
                        ' Reusing the existing element lets one cGridElemStat hold the purchase,
                        ' sales and stock figures of the same cell.
                        If gridData(lMag, lCoul, lTail) Is Nothing Then
                            gElem = New cGridElemStat(CInt(dr("idMag")), CInt(dr("idArt")), CInt(dr("idCoul")), _
                                                      CInt(dr("idTail")), CInt(dr("idLong")))
                        Else
                            gElem = gridData(lMag, lCoul, lTail)

                        End If
                    Else
                        ' When the store or colour index is negative, a later view stores nothing
                        ' for this row.
                        gElem = Nothing

                    End If

                Else
                    ' The first view always creates a fresh element, so figures from an earlier
                    ' refresh do not carry over.
                    gElem = New cGridElemStat(CInt(dr("idMag")), CInt(dr("idArt")), CInt(dr("idCoul")), _
                                              CInt(dr("idTail")), CInt(dr("idLong")))

                End If

                '----
                If Not (gElem Is Nothing) Then

                    Select Case dataType
                        Case ModeConsultStatEnum.ACHAT
                            ' Purchase and sales rows supply qtt, pa and pv. Stock rows also
                            ' supply pam and dernierPA, and pass idArt again as the stock article
                            ' id.
                            gElem.SetSAData(CDec(dr("qtt")), CDbl(dr("pa")), CDbl(dr("pv")))
                        Case ModeConsultStatEnum.VENTE
                            gElem.SetSVData(CDec(dr("qtt")), CDbl(dr("pa")), CDbl(dr("pv")))
                        Case ModeConsultStatEnum.STOCK
                            gElem.SetStockData(CDec(dr("qtt")), CLng(dr("idArt")), CDbl(dr("pam")), _
                                               CDbl(dr("dernierPA")), CDbl(dr("pv")))
                    End Select

                    ' Also writes back a reused element. This keeps the line valid for both the
                    ' new and the reused case.
                    gridData(lMag, lCoul, lTail) = gElem

                End If

            End If
        Next
    End Sub

    Protected Overrides Sub RefreshGrid()
        '----------------------------------------------------------

        Cursor = Cursors.WaitCursor

        ' displays current grid contents to  fgDetail
        If Not printCompareMode Then
            ' Normal mode paints one quantity into the ordinary grid.
            StatRefreshGrid()
        Else

            ' Compare mode paints every data kind into its own block. Block 0 is the primary kind
            ' and the last block is stock, in the same order FillCTLMGrid inserts the sub-blocks.
            Select Case curTypeStat
                Case slCommun.defs.TypeStatEnum.ACHAT

                    ' modeConsult is switched before each StatPrintRefreshGrid call because that
                    ' method reads it to pick the quantity.
                    modeConsult = ModeConsultStatEnum.ACHAT
                    StatPrintRefreshGrid(0)

                    modeConsult = ModeConsultStatEnum.STOCK
                    StatPrintRefreshGrid(1)
                    ' Set back to the primary mode so the info panel and later refreshes show the
                    ' primary figures again.
                    modeConsult = ModeConsultStatEnum.ACHAT


                Case slCommun.defs.TypeStatEnum.VENTE

                    modeConsult = ModeConsultStatEnum.VENTE
                    StatPrintRefreshGrid(0)

                    modeConsult = ModeConsultStatEnum.STOCK
                    StatPrintRefreshGrid(1)
                    modeConsult = ModeConsultStatEnum.VENTE

                Case slCommun.defs.TypeStatEnum.MIXTE_ACHAT

                    modeConsult = ModeConsultStatEnum.ACHAT
                    StatPrintRefreshGrid(0)

                    modeConsult = ModeConsultStatEnum.VENTE

                    StatPrintRefreshGrid(1)

                    modeConsult = ModeConsultStatEnum.STOCK
                    StatPrintRefreshGrid(2)
                    modeConsult = ModeConsultStatEnum.ACHAT


                Case slCommun.defs.TypeStatEnum.MIXTE_VENTE
                    modeConsult = ModeConsultStatEnum.VENTE
                    StatPrintRefreshGrid(0)

                    modeConsult = ModeConsultStatEnum.ACHAT
                    StatPrintRefreshGrid(1)

                    modeConsult = ModeConsultStatEnum.STOCK
                    StatPrintRefreshGrid(2)
                    modeConsult = ModeConsultStatEnum.VENTE


            End Select

            ' subTotalLevel is raised to 1 only while subtotals and the first column are
            ' recalculated, then set back to 0.
            subTotalLevel = 1
            If isTree Then
                RecalculateSubTotalRows()
            End If
            RecalculateFirstCol()
            subTotalLevel = 0
        End If


        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Copies one quantity per cell from the gridData slice at ListIndex into fgDetail, shifted by
    ''' fixedRows and fixedCols. A cell is cleared when it has no element or when the element lacks
    ''' that quantity.
    ''' </summary>
    Private Sub StatRefreshGrid()
        Dim block As Integer = ListIndex

        SetColFormat()

        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT

                Dim row As Integer
                Dim col As Integer

                For row = 0 To gridData.GetUpperBound(1)

                    For col = 0 To gridData.GetUpperBound(2)

                        ' In ACHAT mode only elements with hasSaQtt show saQtt.
                        If gridData(block, row, col) Is Nothing Then
                            fgDetail(row + fixedRows, col + fixedCols) = Nothing
                        ElseIf CType(gridData(block, row, col), cGridElemStat).hasSaQtt Then
                            fgDetail(row + fixedRows, col + fixedCols) = CType(gridData(block, row, col), cGridElemStat).saQtt
                        Else
                            fgDetail(row + fixedRows, col + fixedCols) = Nothing
                        End If

                    Next
                Next

            Case ModeConsultStatEnum.VENTE

                Dim row As Integer
                Dim col As Integer

                For row = 0 To gridData.GetUpperBound(1)

                    For col = 0 To gridData.GetUpperBound(2)

                        ' In VENTE mode only elements with hasSvQtt show svQtt.
                        If gridData(block, row, col) Is Nothing Then
                            fgDetail(row + fixedRows, col + fixedCols) = Nothing
                        ElseIf CType(gridData(block, row, col), cGridElemStat).hasSvQtt Then
                            fgDetail(row + fixedRows, col + fixedCols) = CType(gridData(block, row, col), cGridElemStat).svQtt
                        Else
                            fgDetail(row + fixedRows, col + fixedCols) = Nothing
                        End If

                    Next
                Next

            Case ModeConsultStatEnum.STOCK

                Dim row As Integer
                Dim col As Integer

                For row = 0 To gridData.GetUpperBound(1)

                    For col = 0 To gridData.GetUpperBound(2)

                        ' In STOCK mode only elements with hasQtt show qtt.
                        If gridData(block, row, col) Is Nothing Then
                            fgDetail(row + fixedRows, col + fixedCols) = Nothing
                        ElseIf CType(gridData(block, row, col), cGridElemStat).hasQtt Then
                            fgDetail(row + fixedRows, col + fixedCols) = CType(gridData(block, row, col), cGridElemStat).qtt
                        Else
                            fgDetail(row + fixedRows, col + fixedCols) = Nothing
                        End If

                    Next
                Next
        End Select


        ' Totals are recalculated only when total display is allowed; otherwise the grid is just
        ' resized.
        If allowTotalDisplay Then
            RecalculateTotal()
        Else
            ResizeGrid()
        End If

    End Sub

    ''' <summary>
    ''' Writes one data kind into its block of the print tree built by FillCTLMGrid. block is 0, 1
    ''' or 2, in the order RefreshGrid uses.
    ''' </summary>
    Private Sub StatPrintRefreshGrid(ByVal block As Integer)

        Dim lRow, lCol, step1, sb, rowOff, colOff As Integer

        sb = 0
        lRow = ListIndex

        SetColFormat()

        If curTypeStat = slCommun.defs.TypeStatEnum.ACHAT Or curTypeStat = slCommun.defs.TypeStatEnum.VENTE Then
            ' step1 is the number of blocks per group: 2 for ACHAT or VENTE, 3 for the mixed
            ' types. This matches the FillSubGrid calls.
            step1 = 2
        Else
            step1 = 3
        End If

        If isTree Then
            ' In tree mode each block has one subtitle row plus one row per detail entry; without
            ' the tree, only the subtitle row.
            sb = nbElemCTL(dataDet) + 1
        Else
            sb = 1
        End If

        ' Row offset of this block inside a group. Example: with sb = 4, block 2 gives colOff = 9,
        ' which skips two blocks of 4 rows and the node row.
        colOff = sb * block + 1

        For lCol = 0 To gridData.GetUpperBound(1)

            ' Each line group takes sb * step1 + 1 rows, which is one line node plus step1 blocks
            ' of a subtitle row and nbElemCTL(dataDet) detail rows, as inserted by FillCTLMGrid
            ' and FillSubGrid. lCol already counts sb rows per earlier group, so rowOff adds the
            ' rest: with 3 detail entries in tree mode sb = 4, and for a mixed type (step1 = 3)
            ' each group adds 9 to rowOff.
            rowOff = (sb * (step1 - 1) + 1) * (lCol \ sb)

            ' In tree mode only indexes with lCol Mod sb <> 0 are written; with sb = 4, indexes 0,
            ' 4 and 8 are skipped. With sb = 1 every index is written.
            If sb = 1 Or (lCol Mod sb <> 0) Then
                For lRow = 0 To gridData.GetUpperBound(2)


                    If gridData(ListIndex, lCol, lRow) Is Nothing Then
                        fgDetail(lCol + rowOff + colOff + fixedRows, lRow + fixedCols) = Nothing
                    Else

                        Select Case modeConsult
                            Case ModeConsultStatEnum.ACHAT
                                If CType(gridData(ListIndex, lCol, lRow), cGridElemStat).hasSaQtt Then
                                    fgDetail(lCol + rowOff + colOff + fixedRows, lRow + fixedCols) = _
                                          CType(gridData(ListIndex, lCol, lRow), cGridElemStat).saQtt
                                Else
                                    fgDetail(lCol + rowOff + colOff + fixedRows, lRow + fixedCols) = Nothing
                                End If

                            Case ModeConsultStatEnum.VENTE
                                If CType(gridData(ListIndex, lCol, lRow), cGridElemStat).hasSvQtt Then
                                    fgDetail(lCol + rowOff + colOff + fixedRows, lRow + fixedCols) = _
                                          CType(gridData(ListIndex, lCol, lRow), cGridElemStat).svQtt
                                Else
                                    fgDetail(lCol + rowOff + colOff + fixedRows, lRow + fixedCols) = Nothing
                                End If


                            Case ModeConsultStatEnum.STOCK
                                fgDetail(lCol + rowOff + colOff + fixedRows, lRow + fixedCols) = _
                                          CType(gridData(ListIndex, lCol, lRow), cGridElemStat).qtt
                        End Select
                    End If
                Next

            End If
        Next


    End Sub

    ''' <summary>
    ''' Subtracts the 2 leading rows and columns to reach the gridData cell, then raises ZoomArticle
    ''' with the element's article id. Empty cells do nothing.
    ''' </summary>
    Protected Overrides Sub HandleDoubleClick(ByVal row As Integer, ByVal col As Integer)

        Dim gElem As cGridElemStat = gridData(ListIndex, row - 2, col - 2)

        ' if there is an article ==> zoom sur gms
        If gElem IsNot Nothing Then
            RaiseEvent ZoomArticle(gElem.idArt)
        End If

    End Sub

    ''' <summary>
    ''' Returns the source row behind the selected cell, so the base control can show its details.
    ''' Empty cells return Nothing.
    ''' </summary>
    Protected Overrides Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1.Data.C1DataRow

        '-------------------------------------------------------------

        Dim gElem As cGridElemStat

        If gridData(ListIndex, row - 2, col - 2) Is Nothing Then
            Return Nothing
        End If
        gElem = gridData(ListIndex, row - 2, col - 2)

        Dim id As Integer

        If modeConsult = ModeConsultStatEnum.STOCK Then

            ' Stock rows are searched with idMod, the element's stock article id and its store id.
            id = dvStock.Find(New Object() {idMod, gElem.stockIdArt, gElem.idMag})

            If id < 0 Then Return Nothing

            Return dvStock(id)
        Else
            ' Statistics rows are searched with idMod, store, colour, size and length, in that
            ' order.
            Dim keys As Object() = New Object() {idMod, gElem.idMag, gElem.idCoul, gElem.idTail, gElem.idLong}

            If modeConsult = ModeConsultStatEnum.ACHAT Then
                id = dvStatA.Find(keys)

                ' A negative Find result means no matching row, so Nothing is returned.
                If id < 0 Then Return Nothing

                Return dvStatA(id)
            Else
                id = dvStatV.Find(keys)

                If id < 0 Then Return Nothing

                Return dvStatV(id)
            End If

        End If

    End Function

    ''' <summary>
    ''' In compare mode, builds a tree: header row 0, Total row 1, then one level-0 node per line
    ''' element, each followed by a subtitled block per data kind. Example: a mixed type in tree
    ''' mode with 3 detail entries adds 1 + 3 × 4 = 13 rows per node.
    ''' </summary>
    Protected Overrides Sub FillCTLMGrid()


        ' print version
        If Not printCompareMode Then
            ' default version
            MyBase.FillCTLMGrid()
            ' Outside compare mode, the base layout is used unchanged.
            Exit Sub
        End If

        Dim row, col As Integer

        ' Only content is cleared, so styles and the outline settings stay in place.
        fgDetail.Clear(ClearFlags.Content)

        fgDetail.Tree.Column = 0

        ' we want 2 rows ==> tail , total


        '++++++++++++++++++++++++++++++++++++
        ' row 0
        '++++++++++++++++++++++++++++++++++++

        '  length  ^ tail
        '  colors <
        ' sizeof grid
        fgDetail.Rows.Count = 2
        ' column 0 : caption of the two labels: coul/long
        ' -------------------------------------------
        fgDetail.Cols.Count = nbElemCTL(dataCol) + 2
        fgDetail.Cols(0).AllowEditing = False
        ' Column 0 shows both axis names, line axis first, separated by a slash.
        fgDetail.Cols(0).Caption = texteDataCTL(dataLigne) & "/" & texteDataCTL(dataCol)
        fgDetail.Cols(0).Style = styleTitreV

        ' fill column : tails 
        For col = 0 To nbElemCTL(dataCol) - 1
            ' Data columns start at 2, after the label column and the Total column.
            fgDetail.Cols(col + 2).Caption = GetLabel(dataCol, col)
        Next


        '++++++++++++++++++++++++++++++++++++
        ' column 0 : colors 
        '++++++++++++++++++++++++++++++++++++

        Dim detailRow As Integer = 1

        ' detailRow starts at 1, so the first node goes in at row 2, just below the Total row.
        For row = 0 To nbElemCTL(dataLigne) - 1

            detailRow += 1
            fgDetail.Rows.InsertNode(detailRow, 0)
            fgDetail(detailRow, 0) = GetLabel(dataLigne, row)
            fgDetail.Rows(detailRow).Style = styleTotalH

            ' The block order here must match the block indexes written by RefreshGrid in compare
            ' mode.
            Select Case curTypeStat
                Case slCommun.defs.TypeStatEnum.ACHAT
                    FillSubGrid("Achat", detailRow)
                    FillSubGrid("Stock", detailRow)
                Case slCommun.defs.TypeStatEnum.VENTE
                    FillSubGrid("Vente", detailRow)
                    FillSubGrid("Stock", detailRow)
                Case slCommun.defs.TypeStatEnum.MIXTE_ACHAT
                    FillSubGrid("Achat", detailRow)
                    FillSubGrid("Vente", detailRow)
                    FillSubGrid("Stock", detailRow)
                Case slCommun.defs.TypeStatEnum.MIXTE_VENTE
                    FillSubGrid("Vente", detailRow)
                    FillSubGrid("Achats", detailRow)
                    FillSubGrid("Stock", detailRow)
            End Select


        Next

        '++++++++++++++++++++++++++++++++++++
        ' row10 : total (label)
        '++++++++++++++++++++++++++++++++++++
        fgDetail.Rows(0).Style = styleTitreH
        ' Row 1 holds the totals. SetCompareMode hides it after the rebuild.
        fgDetail(1, 0) = "Total"
        fgDetail.Rows(1).AllowEditing = False
        fgDetail.Rows(1).Style = styleTotalH
        ' The Total row is made twice its current height.
        fgDetail.Rows(1).Height *= 2

        '++++++++++++++++++++++++++++++++++++
        ' col 1 : total (label)
        '++++++++++++++++++++++++++++++++++++
        fgDetail.Cols(1).AllowEditing = False
        fgDetail.Cols(1).Caption = "Total"

        fgDetail.Cols(1).Style = styleTotalV

        SetColFormat()

        fgDetail.AutoSizeCols()

        ' Shows the outline to level 0 only; SetCompareMode then opens it to level 1 or 2.
        fgDetail.Tree.Show(0)
    End Sub

    ''' <summary>
    ''' Inserts a level-1 subtitle row and, in tree mode, one level-2 row per detail entry. row is
    ''' ByRef, so the caller's position moves past everything inserted here.
    ''' </summary>
    Private Sub FillSubGrid(ByVal subTitle As String, ByRef row As Integer)

        row += 1
        fgDetail.Rows.InsertNode(row, 1)
        fgDetail(row, 0) = subTitle
        fgDetail.Rows(row).Style = styleST

        If isTree Then

            Dim l As Integer

            For l = 0 To nbElemCTL(dataDet) - 1
                row += 1

                fgDetail.Rows.InsertNode(row, 2)
                fgDetail(row, 0) = GetLabel(dataDet, l)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Without colours, the base PrepareGrids would not create the article row. A temporary row 1
    ''' is inserted so the base treats it like a colour row, and it is removed again after the base
    ''' call.
    ''' </summary>
    Protected Overrides Function PrepareGrids() As Boolean

        If nbElemCTL(CTL.COUL) = 0 Then

            ' pour réutiliser base.prepare grid, il faut se faire croire que la colonne 0.0.*
            ' est une couleur comme les autres
            SetupArticleRow(False)

            Dim rc As Boolean = MyBase.PrepareGrids()

            ' Must run after the base call, or the temporary row would stay in the grid.
            SetupArticleRow(True)

            Return rc
        Else
            Return MyBase.PrepareGrids()
        End If


    End Function

    ''' <summary>
    ''' Inserts row 1 labelled "Code B.", with each data column's article id read from gridData(0,
    ''' 0, c - 2) (column 2 reads gridData(0, 0, 0)). With undo True, it only removes row 1.
    ''' </summary>
    Private Sub SetupArticleRow(Optional ByVal undo As Boolean = False)
        '-----------------------------------------------------

        ' hack pour forcer prepareGrid à insérer la ligne * 
        If undo Then
            fgDetail.Rows.Remove(1)
            Exit Sub
        End If

        Dim r As Row

        r = fgDetail.Rows.Insert(1)
        r.Style = styleTotalH
        r(0) = "Code B."

        Dim c As Integer

        For c = 2 To fgDetail.Cols.Count - 1

            If gridData(0, 0, c - 2) Is Nothing Then
                r(c) = ""
            Else
                Dim gElem As cGridElemStat = gridData(0, 0, c - 2)
                r(c) = gElem.idArt
            End If

        Next


    End Sub

    ''' <summary>
    ''' Read by RefreshGrid and FillCTLMGrid; only SetCompareMode and EndCompareMode change it.
    ''' </summary>
    Private printCompareMode As Boolean = False

    ''' <summary>
    ''' The flag is set before the rebuild, so FillCTLMGrid and RefreshGrid take their print paths.
    ''' The Total row is then hidden, and the tree opens to level 2 (detail rows) when expandMag is
    ''' True, otherwise to level 1.
    ''' </summary>
    Public Sub SetCompareMode(ByVal expandMag As Boolean)
        '--------------------------------------
        printCompareMode = True

        FillCTLMGrid()
        RefreshGrid()

        fgDetail.Rows(1).Visible = False

        If expandMag Then
            fgDetail.Tree.Show(2)
        Else
            fgDetail.Tree.Show(1)
        End If
    End Sub

    ''' <summary>
    ''' Clears the flag and rebuilds, so the base layout and the single-mode refresh come back.
    ''' </summary>
    Public Sub EndCompareMode()
        '--------------------------------------
        printCompareMode = False

        FillCTLMGrid()
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' When there are no colours, the colour comes from the first row of dvReference, and the
    ''' length only when that row's idLong is not 0. Otherwise the values passed in reach the base
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub PrintModeleHeader(ByVal idMod As Integer, ByVal couleur As String, ByVal longueur As String)
        '--------------------------------------------------------------------
        ' les hmtr d'achat peuvent avoir une cde ne contenant que des article non stockes
        ' ==> dans ce cas , le protoype n'est associé à aucune couleur et aucune long
        ' donc nbElemCTL(coul) = 0 et nbElemCTL(long) = 0
        ' il faut donc récupérer la couleur et la longueur dans la table des prototypes
        If nbElemCTL(CTL.COUL) = 0 Then
            ' Count is used as a Boolean: any non-zero count reads the first row.
            If dvReference.Count Then
                couleur = dvReference(0).Item("couleur")
                If CInt(dvReference(0).Item("idLong")) <> 0 Then
                    longueur = dvReference(0).Item("longueur")
                End If
            End If
        End If

        MyBase.PrintModeleHeader(idMod, couleur, longueur)
    End Sub

    ''' <summary>
    ''' Only runs the designer setup; the data views and type still have to be supplied through
    ''' SetDVData and SetData before any refresh.
    ''' </summary>
    Public Sub New()

        ' This object is designed to be instantiated with New (not through the creator)
        InitializeComponent()

    End Sub

End Class
