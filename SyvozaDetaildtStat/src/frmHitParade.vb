' Shows a ranked "hit parade" of models, or model and colour pairs, by purchase or sales quantity,
' with stock, quantities still to receive, amounts, margins and penetration rates. ShowDialog must
' run first because it sets the statistics type, which the grid layout, filling, totals and
' printing all read. FillGrid reads global totals, picks one of several data views, fills the
' dataset (BeforeFill adds the user's filters), and then adds one grid row per ranked item. Each
' row runs two stored procedures for its stock figures. ComputeTotal then recomputes the ratio
' columns on the total row, and PrintDetails prints one detail grid per row for the comparison
' report.
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid

''' <summary>
''' Search form built on the base search dialog; the base class drives the dialog lifecycle and
''' calls the overridden hooks below.
''' </summary>
Public Class frmHitParade
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Purchase or sales mode, set by ShowDialog before the base dialog opens; almost every method
    ''' branches on it.
    ''' </summary>
    Private typeStat As defs.TypeStatEnum
    ''' <summary>
    ''' Filter options (top N, supplier, category, sub-category, criterion) edited by frmFilterHitP
    ''' and read by FillGrid, BeforeFill and SetLblFilter.
    ''' </summary>
    Private filterOpt As New StatFilterOpt
    ''' <summary>
    ''' Data view selected in FillGrid; BeforeFill uses its table view name, so it must be assigned
    ''' before the dataset is filled.
    ''' </summary>
    Private currentDV As C1.Data.C1DataView
    ''' <summary>
    ''' Two amounts read from GetStatTotalsDivers in sales mode; they are subtracted in the summary
    ''' margin and, when hasDivers is set, in the total-row markup.
    ''' </summary>
    Private patDivers As Double = 0
    Private pvtDivers As Double = 0
    ''' <summary>
    ''' Set by FillGrid when any listed row has idMod 0; ComputeTotal uses it to choose which markup
    ''' formula applies.
    ''' </summary>
    Private hasDivers As Boolean = False

    ''' <summary>
    ''' Grid column indices; the order must match myColList entry for entry, because ColList is
    ''' indexed by these values.
    ''' </summary>
    Private Enum colDef
        order
        fourn
        cat
        sCat
        model
        color
        qttStock
        qttARecevoir
        qtt
        percQtt
        nbrSem
        total
        PAT
        percTot
        txMarque
        pourcMargeNette
        prixMoy
        txPenetration
        idMod
        idCoul
        tva
        pvHT
        lastCol
    End Enum

    ' Fournisseur - Cat - SCat - Modèle - Couleur - Qtt - %Qtt - Nbr Sem. - Total - % Tot - Prix Moy


    Public Sub New()

        InitializeComponent()

        ' The sizer follows the grid's size.
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' The column descriptions must be assigned before any ColList caption or visibility change
        ' in PrepareGrid.
        MyBase.ColList = myColList
        ' Passes the average-price column to the base together with the total and quantity columns
        ' it relates to.
        MyBase.AddAverageCol(colDef.prixMoy, colDef.total, colDef.qtt)


        ' Two fixed rows: row 0 holds the merged group headers built in PrepareGrid, and row 1
        ' holds the column captions. MouseEnterCell tests for row 1 for this reason.
        Me.fixedRows = 2
        Me.frozenCols = 1
        ' The rank column holds the 1-based position, and the model column holds idMod; both are
        ' given to the base class.
        Me.rankCol = colDef.order
        Me.modelCol = colDef.idMod
        Me.supportPrintingDetail = True
        Me.RequiredAccess = slBase.UserAccess.Warn

    End Sub

    ''' <summary>
    ''' Stores the mode first, because the base ShowDialog triggers the overridden hooks that read
    ''' typeStat.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal typeStat As defs.TypeStatEnum) As DialogResult
        Me.typeStat = typeStat
        If typeStat = defs.TypeStatEnum.achat Then
            Me.Text = "Statistiques achat - Hit parade"
            Me.ucDateSel.TitleText = "Période achats"
            Me.SetIcon(My.Resources.StatAHitP_16)
            ' In purchase mode the GC order filter and the "stock to deliver" group are hidden; in
            ' sales mode they are hidden only when Utils.CanUsePR is false.
            Me.UcGCFilter1.Visible = False
            Me.gbStockALivrer.Visible = False
        Else
            Me.Text = "Statistiques vente - Hit parade"
            Me.ucDateSel.TitleText = "Période ventes"
            Me.SetIcon(My.Resources.StatVHitP_16)
            If Not Utils.CanUsePR Then
                Me.UcGCFilter1.Visible = False
                Me.chkExclureLesCommandesGC.Visible = False
            End If
        End If
        Me.SetLblFilter()
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        ' Initial sort is by quantity, largest first, which matches the dataset's "quantite DESC"
        ' order.
        Me.fgResult.Sort(SortFlags.Descending, colDef.qtt)
    End Sub

    ' Désactivés les colonnes dont les droits d'accès ne sont pas vérifiés.
    Protected Overrides Sub PrepareGrid()

        ' Captions and visibility are set on ColList before MyBase.PrepareGrid builds the grid
        ' columns; settings on fgResult.Cols are made after it.
        If Me.typeStat = defs.TypeStatEnum.achat Then
            ' The placeholder captions "X", "Total X" and "P.X.M." in myColList are replaced here
            ' by the purchase or sales wording.
            MyBase.ColList(colDef.qtt).Caption = "Achat"
            MyBase.ColList(colDef.total).Caption = "Total Achat"
            MyBase.ColList(colDef.prixMoy).Caption = "P.A.M"
            MyBase.ColList(colDef.qttARecevoir).Visible = False
            MyBase.ColList(colDef.nbrSem).Visible = False
        Else
            MyBase.ColList(colDef.qtt).Caption = "Vente"
            MyBase.ColList(colDef.total).Caption = "Total Vente"
            MyBase.ColList(colDef.prixMoy).Caption = "P.V.M"
        End If

        MyBase.PrepareGrid()
        With Me.fgResult
            If Me.typeStat = defs.TypeStatEnum.achat Then
                ' Without the PA right, purchase mode hides every amount column, while sales mode
                ' hides only the two margin columns.
                If Not Utils.CanViewPA Then
                    .Cols(colDef.total).Visible = False
                    .Cols(colDef.prixMoy).Visible = False
                    .Cols(colDef.txMarque).Visible = False
                    .Cols(colDef.pourcMargeNette).Visible = False
                    .Cols(colDef.percTot).Visible = False
                End If
                ' Penetration is a sales ratio, so it is always hidden in purchase mode.
                .Cols(colDef.txPenetration).Visible = False
            Else
                If Not Utils.CanViewPA Then
                    .Cols(colDef.txMarque).Visible = False
                    .Cols(colDef.pourcMargeNette).Visible = False
                End If
            End If
        End With


        'Création des cellules fusionnées
        With Me.fgResult.Rows(0)
            ' Row 0 merges adjacent equal cells, so giving each range one value gives a single
            ' centred group header.
            .AllowMerging = True
            .TextAlign = TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
        End With

        Dim cellRange As C1.Win.C1FlexGrid.CellRange
        ' Groups the descriptive columns, from supplier to colour, under one header.
        cellRange = Me.fgResult.GetCellRange(0, colDef.fourn, 0, colDef.color)
        cellRange.Data = "Désignation"

        ' Groups the stock, to-receive, quantity, percentage and weeks columns.
        cellRange = Me.fgResult.GetCellRange(0, colDef.qttStock, 0, colDef.nbrSem)
        cellRange.Data = "Quantités"

        ' Groups the total through penetration columns; the hidden id, tva and pvHT columns fall
        ' outside all three ranges.
        cellRange = Me.fgResult.GetCellRange(0, colDef.total, 0, colDef.txPenetration)
        cellRange.Data = "Montants"

        ' Holders of the stockSpec right never see the supplier column; PrintDetails leaves the
        ' supplier out of its headers under the same right.
        Me.fgResult.Cols(colDef.fourn).Visible = Not defs.gAdminOptMgr.HasRight(slBase.PosteAccess.stockSpec)


        Me.fgResult.AutoSizeCols()
    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)

        ' When print preview is off and no printer is installed, the compare print button stays
        ' disabled whatever value enable has.
        If slBase.defs.MyPoste.DispPrintPrev = False AndAlso Not Utils.HasPrinterInstalled Then
            Me.btPrintCompare.Enabled = False
        Else
            Me.btPrintCompare.Enabled = enable
        End If
    End Sub


    ''' <summary>
    ''' Returns the number of rows added. For example, with topn 50 and 30 view rows, nbrItems is
    ''' 29, the loop adds 30 rows and the method returns 30. With an empty view, nbrItems is -1, no
    ''' row is added and the method returns 0.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer

        ' Holds the colour id of the current row in colour mode; in model mode it stays 0, so the
        ' stock procedures are called with idCoul 0.
        Dim nbr As Integer = 0

        Const key As String = ""
        ' One-element array that receives the current table view name before Fill.
        Dim v As String() = New String() {key}
        Dim pass, nbrItems As Integer
        Dim topn As Integer = filterOpt.topn
        Dim nbrSem As Integer = Me.ucDateSel.NbrSem


        ' Stores the date selection before the procedures run.
        Me.ucDateSel.Store()
        ' Reset on every search so that hasDivers reflects only the rows listed this time.
        Me.hasDivers = False

        Dim tot, total, PAT, patLigne As Double
        Dim actualQtt, qtt As Decimal
        Dim aqtty As Decimal

        ' lecture stats globales
        Using p As New cProcExec("GetStatTotals")
            p.AddParam("typeStat", Me.typeStat)
            p.AddParam("idCat", Me.filterOpt.idCat)
            p.AddParam("idSCat", Me.filterOpt.idSCat)
            p.AddParam("idFourn", Me.filterOpt.idFourn)
            p.AddParam("idCrit", Me.filterOpt.idCrit)
            p.AddParam("excludeGC", CInt(Me.UcGCFilter1.SelectedMode))

            ' If several rows come back, the last one wins. If none come back, the three totals
            ' stay 0, and the per-row percentages later divide by them.
            With p.ExecReader
                While .Read
                    actualQtt = .GetDecimal(0)
                    total = CDbl(.GetDecimal(1))
                    PAT = CDbl(.GetDecimal(2))
                End While
                .Close()
            End With
        End Using

        If Me.typeStat = defs.TypeStatEnum.achat Then

            If Utils.CanViewPA Then
                ' Purchase summary margin is PAT / total rounded to 2 places, for example 1500 /
                ' 1000 = 1.5. A total of 0 shows 0.
                Me.lblResume.Text = String.Format("Montant: {0:C}; Qte.: {1:G}; Marge: {2:F2}", total, actualQtt, If(total <> 0, Math.Round(PAT / total, 2), 0.0))
            Else
                Me.lblResume.Text = String.Format("Qte.: {0:G}", actualQtt)
            End If
        Else

            ' Sales mode only: reads the two amounts stored in patDivers and pvtDivers, filtered
            ' like the totals but without the type or GC parameters.
            Using p As New cProcExec("GetStatTotalsDivers")
                With p
                    .AddParam("idCat", Me.filterOpt.idCat)
                    .AddParam("idSCat", Me.filterOpt.idSCat)
                    .AddParam("idFourn", Me.filterOpt.idFourn)
                    .AddParam("idCrit", Me.filterOpt.idCrit)
                End With

                With p.ExecReader
                    While .Read
                        Me.patDivers = CDbl(.GetDecimal(0))
                        Me.pvtDivers = CDbl(.GetDecimal(1))
                    End While
                    .Close()
                End With
            End Using

            If Utils.CanViewPA Then

                ' Sales summary margin: (PAT - pvtDivers) / (total - patDivers), rounded to 2
                ' places; 0 when the divisor is 0. In sales mode the third total column is the
                ' amount shown in the summary.
                Dim pvm As Double = CDbl(IIf(total - Me.patDivers <> 0, Math.Round((PAT - Me.pvtDivers) / (total - Me.patDivers), 2), 0))
                Me.lblResume.Text = String.Format("Montant: {0:C}; Qte.: {1:G}; Marge: {2:F2}", PAT, actualQtt, pvm)
            Else
                Me.lblResume.Text = String.Format("Montant: {0:C}; Qte.: {1:G}", PAT, actualQtt)
            End If

        End If

        ' The colour column appears only in colour mode; model mode leaves it and idCoul empty.
        Me.fgResult.Cols(colDef.color).Visible = Me.rbCouleur.Checked

        If Me.rbModel.Checked Then
            If Me.typeStat = defs.TypeStatEnum.achat Then
                Me.currentDV = Me.dvStatAHitParade
            Else
                ' In sales mode the GC filter chooses among all orders, orders without GC, and GC
                ' orders only. Each choice has its own view in both model and colour mode.
                Select Case Me.UcGCFilter1.SelectedMode
                    Case defs.GCFilterMode.tousLesCommandes
                        Me.currentDV = Me.dvStatVHitParade
                    Case defs.GCFilterMode.sansCommandeGC
                        Me.currentDV = Me.dvStatVHitParadeHorsGC
                    Case defs.GCFilterMode.commandesGCSeules
                        Me.currentDV = dvStatVHitParadeGC
                End Select
            End If
        Else
            If Me.typeStat = defs.TypeStatEnum.achat Then
                Me.currentDV = Me.dvStatAHitParadeCouleur
            Else
                Select Case Me.UcGCFilter1.SelectedMode
                    Case defs.GCFilterMode.tousLesCommandes
                        Me.currentDV = Me.dvStatVHitParadeCouleur
                    Case defs.GCFilterMode.sansCommandeGC
                        Me.currentDV = Me.dvStatVHitParadeCouleurHorsGC
                    Case defs.GCFilterMode.commandesGCSeules
                        Me.currentDV = dvStatVHitParadeCouleurGC
                End Select
            End If
        End If

        ' Sorting by quantity descending makes index 0 the top seller, so the loop below ranks
        ' rows by position.
        Me.currentDV.Sort = "quantite DESC"

        'lecture des quantités de stock

        Dim p1 As New cProcExec("GetStockMod")
        p1.AddParam("idMod", 0)
        p1.AddParam("idCoul", 0)
        p1.AddParam("idMag", 0)
        p1.AddParam("qtt", CDec(0), ParameterDirection.Output)


        ' lecture des quantités à venir
        ' idMod idCoul dateDebut dateFin datelivcom excludeGC 
        Dim p2 As New cProcExec("GetSTockComModele")

        ' Sales mode only: the to-receive procedure also takes the delivery date range, the
        ' delivery-date flag and the GC exclusion. In purchase mode p2 is never executed.
        If Me.typeStat = defs.TypeStatEnum.vente Then
            p2.AddParam("idMod", 0)
            p2.AddParam("idCoul", 0)
            p2.AddParam("dateDebut", Me.UcDateRangeStockLivr.StartDateStr)
            p2.AddParam("dateFin", Me.UcDateRangeStockLivr.EndDateStr)
            p2.AddParam("datelivcom", chkLivr.Checked)
            p2.AddParam("excludeGC", Me.chkExclureLesCommandesGC.Checked)
            p2.AddParam("qtt", CDec(0), ParameterDirection.Output)
        End If

        Try
        MyBase.BeginDatabaseSearch()

        ' The view's table name selects what is filled. Fill raises BeforeFill, which adds the
        ' filterOpt conditions for this same table.
        v(0) = Me.currentDV.TableViewName
        Me.DSStatAVHitParade.Clear()
        Me.DSStatAVHitParade.Fill(v)

        MyBase.EndDatabaseSearch()

        ' Either every row is shown or only the first topn; a view with fewer rows than topn is
        ' shown entirely.
        If Me.filterOpt.displayAll Or Me.currentDV.Count < topn Then
            nbrItems = Me.currentDV.Count - 1
        Else
            nbrItems = topn - 1
        End If


        For pass = 0 To nbrItems
            ' Progress fraction pass / nbrItems; a single-row result reports 1 to avoid dividing
            ' by 0.
            MyBase.StepProgressBar(If(nbrItems = 0, 1, pass / nbrItems))

            Dim dvRow As C1.Data.C1DataRow = Me.currentDV.Item(pass)
            With Me.fgResult
                Dim gridRow As Row = .Rows.Add
                Dim modId As Integer

                modId = dvRow.Item("idMod")
                tot = CDbl(dvRow.Item("PVT"))
                patLigne = CDbl(dvRow.Item("PAT"))
                qtt = dvRow.Item("quantite")

                ' A row with idMod 0 marks the presence of the idMod 0 entry, which ComputeTotal
                ' handles separately.
                If modId = 0 Then
                    Me.hasDivers = True
                End If

                gridRow.Item(colDef.idMod) = modId

                gridRow.Item(colDef.order) = pass + 1
                If Me.rbCouleur.Checked Then
                    nbr = dvRow.Item("idCoul")

                    gridRow.Item(colDef.idCoul) = nbr
                    gridRow.Item(colDef.color) = dvRow.Item("nomCoul")
                End If
                gridRow.Item(colDef.fourn) = dvRow.Item("nomFourn")
                gridRow.Item(colDef.cat) = dvRow.Item("nomCat")
                gridRow.Item(colDef.sCat) = dvRow.Item("sCat")
                gridRow.Item(colDef.model) = dvRow.Item("model")

                gridRow.Item(colDef.txMarque) = dvRow.Item("marge")

                ' Tax-exclusive price from the row's PVT and its integer VAT rate: 120 with tva 20
                ' gives 120 / 1.2 = 100.
                Dim pvHt As Double = tot / (1 + CInt(dvRow.Item("tva")) / 100)
                gridRow.Item(colDef.pvHT) = pvHt
                ' Net margin ratio on the tax-exclusive price: with pvHt 100 and PAT 60, (100 -
                ' 60) / 100 = 0.4.
                gridRow.Item(colDef.pourcMargeNette) = (pvHt - patLigne) / pvHt

                gridRow.Item(colDef.qtt) = qtt
                ' Share of the overall quantity read from GetStatTotals, not of the rows shown.
                gridRow.Item(colDef.percQtt) = qtt / actualQtt
                ' Purchase mode puts the row PAT in total and divides it by the global total.
                ' Sales mode keeps PAT in its own column, puts PVT in total and divides PVT by the
                ' global third total.
                If Me.typeStat = defs.TypeStatEnum.achat Then
                    gridRow.Item(colDef.prixMoy) = dvRow.Item("PAM")
                    gridRow.Item(colDef.total) = patLigne
                    gridRow.Item(colDef.percTot) = patLigne / total
                Else
                    gridRow.Item(colDef.prixMoy) = dvRow.Item("PVM")
                    gridRow.Item(colDef.PAT) = patLigne
                    gridRow.Item(colDef.total) = tot
                    gridRow.Item(colDef.percTot) = tot / PAT
                End If

                ' nbr is only reassigned in colour mode, so in model mode it keeps its initial 0
                ' for every row.
                p1.ChangeParamValue("idMod", modId)
                p1.ChangeParamValue("idCoul", nbr)

                p1.Exec()

                gridRow.Item(colDef.qttStock) = p1.DblParamValue("qtt")

                If Me.typeStat = defs.TypeStatEnum.vente Then
                    p2.ChangeParamValue("idMod", modId)
                    p2.ChangeParamValue("idCoul", nbr)

                    p2.Exec()
                    aqtty = p2.DecParamValue("qtt")

                    ' Quantity to receive, passed through the global quantity formatting before it
                    ' is stored.
                    gridRow.Item(colDef.qttARecevoir) = defs.gGlobalOptions.QttValue(aqtty)
                    ' Penetration is sold / (sold + stock): 20 sold with 30 in stock gives 20 / 50
                    ' = 0.4. If both are 0, it shows 0.
                    If qtt + p1.DecParamValue("qtt") = 0 Then
                        gridRow.Item(colDef.txPenetration) = 0
                    Else
                        gridRow.Item(colDef.txPenetration) = qtt / (qtt + p1.DecParamValue("qtt"))
                    End If

                    ' Weeks of cover: (stock + to receive) / (qtt / weeks). Stock 30 plus 10 to
                    ' receive, with 20 sold over 10 weeks, gives 40 / 2 = 20 weeks. It is 0 when
                    ' nothing sold or nothing is available, and left empty when the period has no
                    ' weeks.
                    If nbrSem <> 0 Then

                        If CDec(gridRow.Item(colDef.qtt)) = 0 OrElse CDec(gridRow.Item(colDef.qttStock)) + CDec(gridRow.Item(colDef.qttARecevoir)) <= 0 Then
                            gridRow.Item(colDef.nbrSem) = 0
                        Else
                            gridRow.Item(colDef.nbrSem) = (CDec(gridRow.Item(colDef.qttStock)) + CDec(gridRow.Item(colDef.qttARecevoir))) / (CDec(gridRow.Item(colDef.qtt)) / nbrSem)
                        End If

                    End If
                End If

            End With ' dvRow

        Next

        Finally
            ' Both procedure objects are released even if filling or a row fails.
            p1.Dispose()
            p2.Dispose()
        End Try

        Return nbrItems + 1
    End Function


    Protected Overrides Sub RefreshTotal()
        ' The base total row is labelled "Total partiel".
        MyBase.RefreshTotal("Total partiel", -1)
    End Sub

    ''' <summary>
    ''' After the base computes the total row, sales mode replaces the ratio columns there, because
    ''' sums of per-row ratios would be meaningless.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)

        MyBase.ComputeTotal(clearGrid)

        If Me.typeStat = defs.TypeStatEnum.vente Then
            With fgResult.Rows(Me.totalRow)
                ' Total-row penetration uses summed quantities: sold 200 with stock 300 gives 200
                ' / 500 = 0.4. Unlike the rows, quantities to receive are not included.
                If CDec(.Item(colDef.qtt)) + CDec(.Item(colDef.qttStock)) = 0 Then
                    .Item(colDef.txPenetration) = 0
                Else
                    .Item(colDef.txPenetration) = CDec(.Item(colDef.qtt)) / (CDec(.Item(colDef.qtt)) + CDec(.Item(colDef.qttStock)))
                End If

                ' When the list contains the idMod 0 entry, the divers amounts are taken out
                ' first. Total 1000, PAT 500, pvtDivers 100 and patDivers 50 give (1000 - 100) /
                ' (500 - 50) = 2. A zero divisor leaves the value from the base total.
                If Me.hasDivers Then
                    If CDbl(.Item(colDef.PAT)) - Me.patDivers <> 0 Then
                        .Item(colDef.txMarque) = (CDbl(.Item(colDef.total)) - Me.pvtDivers) / (CDbl(.Item(colDef.PAT)) - Me.patDivers)
                    End If
                Else
                    If CDbl(.Item(colDef.PAT)) <> 0 Then
                        .Item(colDef.txMarque) = CDbl(.Item(colDef.total)) / CDbl(.Item(colDef.PAT))
                    End If
                End If

                ' Net margin from the summed pvHT and PAT columns, on the same formula as each
                ' row.
                .Item(colDef.pourcMargeNette) = (CDbl(.Item(colDef.pvHT)) - CDbl(.Item(colDef.PAT))) / CDbl(.Item(colDef.pvHT))
            End With

        End If
    End Sub

    ''' <summary>
    ''' Opens the detail form for the clicked row's model and colour; sales mode also passes the
    ''' delivery range and flag.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        Using f As New frmStatHitPDetail

            If Me.typeStat = defs.TypeStatEnum.vente Then
                f.InitData(CInt(gridRow.Item(colDef.idMod)), CInt(gridRow.Item(colDef.idCoul)),
                           Me.UcDateRangeStockLivr.StartDateStr, Me.UcDateRangeStockLivr.EndDateStr,
                           Me.chkLivr.Checked, Me.typeStat)
            Else
                f.InitData(CInt(gridRow.Item(colDef.idMod)), CInt(gridRow.Item(colDef.idCoul)), Me.typeStat)
            End If

            f.InitLbl(CInt(gridRow.Item(colDef.order)), CStr(gridRow.Item(colDef.fourn)),
                CStr(gridRow.Item(colDef.cat)), CStr(gridRow.Item(colDef.sCat)),
                CStr(gridRow.Item(colDef.model)), CStr(gridRow.Item(colDef.color)))
            ' The detail form receives the current GC filter mode so that its figures match this
            ' grid.
            f.ShowDialog(Me.UcGCFilter1.SelectedMode)
        End Using
    End Sub

    ''' <summary>
    ''' Builds the filter description shown on screen and reused as row 1 of the printed header
    ''' table.
    ''' </summary>
    Private Sub SetLblFilter()
        If Me.filterOpt.displayAll Then
            Me.lblFilter.Text = "Affichage de toutes les valeurs."
        Else
            Me.lblFilter.Text = "Affichage des " & CStr(Me.filterOpt.topn) & " premières valeurs."
        End If

        ' A nonzero id counts as an active filter; 0 means no filter on that field.
        If Me.filterOpt.idFourn Then
            Me.lblFilter.Text &= Environment.NewLine & "Fournisseur: " & Me.filterOpt.nomFourn
        End If

        If Me.filterOpt.idCat Then
            Me.lblFilter.Text &= Environment.NewLine & "Catégorie: " & Me.filterOpt.nomCat
        End If

        If Me.filterOpt.idSCat Then
            Me.lblFilter.Text &= Environment.NewLine & "Sous Catégorie: " & Me.filterOpt.nomSCat
        End If

        If Me.filterOpt.idCrit Then
            Me.lblFilter.Text &= Environment.NewLine & "Critère: " & Me.filterOpt.nomCrit
        End If

    End Sub

    ''' <summary>
    ''' Only an OK from the filter dialog refreshes the label and passes False to
    ''' EnableActionButtons. filterOpt is handed to the dialog, which edits the same object.
    ''' </summary>
    Private Sub ChangeFilter()
        Using f As New frmFilterHitP
            If f.ShowDialog(Me.filterOpt) = DialogResult.OK Then
                SetLblFilter()
                EnableActionButtons(False)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The header table reuses the summary and filter labels, so it reflects the last search and
    ''' filter.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        Me.SetDefaultHeaderTable(Me.ucDateSel)
        filterTable = cp.PrepareHeaderTable
        With filterTable

            .Cells(0, 0).Text = Me.lblResume.Text
            .Cells(1, 0).Text = Me.lblFilter.Text
            If Me.typeStat = defs.TypeStatEnum.vente Then
                Dim p As Integer = 2


                ' p is advanced even when the GC line is skipped, so the date line is always row 3
                ' and the exclusion line always row 4.
                If Me.UcGCFilter1.Visible Then
                    .Cells(p, 0).Text = Me.UcGCFilter1.GetPrintableText
                End If
                p += 1

                If Me.chkLivr.Checked Then
                    .Cells(p, 0).Text = String.Format("Inclus les commandes à livrer entre le {0} et le {1}", Me.UcDateRangeStockLivr.StartDateStr, Me.UcDateRangeStockLivr.EndDateStr)
                Else
                    .Cells(p, 0).Text = String.Format("Inclus les commandes passées entre le {0} et le {1}", Me.UcDateRangeStockLivr.StartDateStr, Me.UcDateRangeStockLivr.EndDateStr)
                End If
                p += 1

                If Me.chkExclureLesCommandesGC.Checked Then
                    .Cells(p, 0).Text = "A l'exclusion des commandes internes et client"
                End If

            End If
        End With
    End Sub

    Protected Overrides Function GetTextReportHeader() As String

        Dim s As String

        ' printingDetail is true only during PrintCompare, so the title switches to the comparison
        ' wording just for that print.
        If Me.printingDetail Then
            s = "Comparaison - hit parade des modèles "
        Else
            s = "Hit parade des modèles "
        End If

        If Me.typeStat = defs.TypeStatEnum.achat Then
            s &= "achetés. "
        Else
            s &= "vendus. "
        End If

        If Me.rbModel.Checked Then
            s &= "Cumul au modèle"
        Else
            s &= "Cumul à la couleur"
        End If

        Return s
    End Function

    ''' <summary>
    ''' The flags tell the base print routine to skip the main grid and print details instead. They
    ''' are reset after ProcessPrintGrid returns.
    ''' </summary>
    Private Sub PrintCompare(ByVal previewMode As Boolean)
        Me.printingDetail = True
        Me.skipGridPrint = True
        Me.ProcessPrintGrid(previewMode)
        Me.skipGridPrint = False
        Me.printingDetail = False
    End Sub

    ''' <summary>
    ''' Runs with a progress callback as status. For each data row it prints a header line and then
    ''' the grid that frmStatHitPDetail fills for that model and colour.
    ''' </summary>
    Protected Overrides Sub PrintDetails(ByVal status As Object)
        Dim statProg As IProgressCallback = CType(status, IProgressCallback)

        Me.printOptions.docTitle = "Hit Parade"
        Me.printOptions.singleCTL = False
        ' A single detail form is reused for every row; each row gets new InitData and FillGrid
        ' calls.
        Using vueGlobale As New frmStatHitPDetail()
            Try
                statProg.Begin(Me.firstDataRow, Me.lastDataRow)

                cp.NewLine(2)

                For p As Integer = Me.firstDataRow To Me.lastDataRow
                    Dim itm As Row = Me.fgResult.Rows(p)
                    ' Checks for abort before each row; Return still goes through Finally, which
                    ' ends the progress display.
                    If statProg.IsAborting Then Return
                    statProg.SetText("Impression modèle: " & CStr(itm.Item(colDef.model)))
                    statProg.StepTo(p)
                    ' Sleep(0) gives up the rest of the time slice between rows.
                    System.Threading.Thread.Sleep(0)

                    Dim hearderText As String
                    ' The supplier is left out under the stockSpec right, matching the hidden
                    ' supplier column.
                    If defs.gAdminOptMgr.HasRight(slBase.PosteAccess.stockSpec) Then
                        hearderText = String.Format("{0} - {1} - {2} - {3}", itm.Item(colDef.order),
                                                        itm.Item(colDef.cat),
                                                        itm.Item(colDef.sCat),
                                                        itm.Item(colDef.model))
                    Else
                        hearderText = String.Format("{0} - {1} - {2} - {3} - {4}", itm.Item(colDef.order),
                                                         itm.Item(colDef.fourn),
                                                         itm.Item(colDef.cat),
                                                         itm.Item(colDef.sCat),
                                                         itm.Item(colDef.model))
                    End If
                    ' The colour is added only in colour mode, where the colour cell has been
                    ' filled.
                    If Not Me.rbModel.Checked Then
                        hearderText &= " - " & CStr(itm.Item(colDef.color))
                    End If

                    cp.AddText(hearderText)

                    If Me.typeStat = defs.TypeStatEnum.vente Then
                        vueGlobale.InitData(CInt(itm.Item(colDef.idMod)), CInt(itm.Item(colDef.idCoul)),
                               Me.UcDateRangeStockLivr.StartDateStr, Me.UcDateRangeStockLivr.EndDateStr,
                               Me.chkLivr.Checked, Me.typeStat)
                    Else
                        vueGlobale.InitData(CInt(itm.Item(colDef.idMod)), CInt(itm.Item(colDef.idCoul)), Me.typeStat)
                    End If

                    vueGlobale.FillGrid(Me.UcGCFilter1.SelectedMode)

                    Dim tmpGrid As C1.Win.C1FlexGrid.C1FlexGrid = vueGlobale.GetGrid
                    cp.AddGrid(tmpGrid)
                    cp.NewLine()
                Next
            Catch ex1 As Threading.ThreadAbortException
            Catch ex2 As Threading.ThreadInterruptedException
            Finally
                If statProg IsNot Nothing Then statProg.End()
            End Try
        End Using

    End Sub


    Protected Overrides Sub MouseEnterCell(ByVal row As Integer, ByVal col As Integer)
        ' Row 1 is the caption row; only the weeks and penetration columns get explanatory
        ' tooltips.
        If row = 1 Then
            Select Case col
                Case colDef.nbrSem
                    Me.tTip.SetToolTip(Me.fgResult, "Nombre de semaines prévisionelles de stocks")
                Case colDef.txPenetration
                    Me.tTip.SetToolTip(Me.fgResult, "Taux de pénétration " & vbCrLf & "(Qtt vendue / (Qtt Vendue + Qtt Stock)")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Changing between model and colour, like changing the dates, calls
    ''' EnableActionButtons(False).
    ''' </summary>
    Private Sub rbModel_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbModel.CheckedChanged
        EnableActionButtons(False)
    End Sub

    Private Sub btFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btFilter.Click
        ChangeFilter()
    End Sub

    Private Sub frmHitParade_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            ChangeFilter()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F6 And Me.btPrintCompare.Enabled And Me.btPrintCompare.Visible Then
            Me.PrintCompare(e.Shift)
            e.Handled = True
        End If
    End Sub

    Private Sub ucDateSel_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ucDateSel.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub btPrintCompare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btPrintCompare.Click
        ' Shift held while clicking selects preview mode.
        PrintCompare((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    ''' <summary>
    ''' Adds the filterOpt conditions to the table being filled. A sub-category takes precedence
    ''' over its category, so idCat is used only when idSCat is 0.
    ''' </summary>
    Private Sub DSStatAVHitParade_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSStatAVHitParade.BeforeFill
        If Me.filterOpt.idFourn Then
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSStatAVHitParade, Me.currentDV.TableViewName, "idFourn = " & CStr(Me.filterOpt.idFourn)))
        End If
        If Me.filterOpt.idSCat <> 0 Then
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSStatAVHitParade, Me.currentDV.TableViewName, "idsCat = " & CStr(Me.filterOpt.idSCat)))
        Else
            If Me.filterOpt.idCat <> 0 Then
                e.Filter.Add(New C1.Data.FilterCondition(Me.DSStatAVHitParade, Me.currentDV.TableViewName, "idCat = " & CStr(Me.filterOpt.idCat)))
            End If
        End If

        If Me.filterOpt.idCrit Then
            ' The criterion filter keeps models that appear with that criterion in mod_crit.
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSStatAVHitParade, Me.currentDV.TableViewName, "[idMod] in (select idMod from mod_crit where idCrit = " & CStr(Me.filterOpt.idCrit) & ")"))
        End If

    End Sub

    ''' <summary>
    ''' The GC mode, stored as its integer value, and the exclusion checkbox are saved only in sales
    ''' mode when PR is usable; the delivery-date checkbox is always saved.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        If Me.typeStat = defs.TypeStatEnum.vente AndAlso Utils.CanUsePR Then
            slBase.defs.gDialogOptMgr.SetOption(Me, "GCMode", CInt(Me.UcGCFilter1.SelectedMode).ToString)
            slBase.defs.gDialogOptMgr.SetOption(Me, Me.chkExclureLesCommandesGC)
        End If
        slBase.defs.gDialogOptMgr.SetOption(Me, Me.chkLivr)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        If Me.typeStat = defs.TypeStatEnum.vente AndAlso Utils.CanUsePR Then
            ' A missing GC mode option reads as "0" and is cast to GCFilterMode.
            Me.UcGCFilter1.SelectedMode = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "GCMode", "0"), defs.GCFilterMode)
            slBase.defs.gDialogOptMgr.GetOption(Me, Me.chkExclureLesCommandesGC, False)
        End If
        slBase.defs.gDialogOptMgr.GetOption(Me, Me.chkLivr, False)
    End Sub

#Region "Column definition list"

    ''' <summary>
    ''' One description per colDef value, in the same order; captions containing "X" are replaced in
    ''' PrepareGrid.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc)() From {
        New cGridColDesc("Rang", cGridColDesc.gridColType.uint),
        New cGridColDesc("Fournisseur", cGridColDesc.gridColType.frnRef, 8),
        New cGridColDesc("Catégorie", cGridColDesc.gridColType.frnRef, 8),
        New cGridColDesc("Sous catégorie", cGridColDesc.gridColType.frnRef, 8),
        New cGridColDesc("Modèle", cGridColDesc.gridColType.frnRef, 8),
        New cGridColDesc("Couleur", cGridColDesc.gridColType.frnRef, 9),
        New cGridColDesc("Stock", cGridColDesc.gridColType.qtt, 10),
        New cGridColDesc("A livrer", cGridColDesc.gridColType.qtt, 10),
                New cGridColDesc("X", cGridColDesc.gridColType.qtt, 2),
                New cGridColDesc("% Qte.", cGridColDesc.gridColType.percent, 2),
                New cGridColDesc("Sem.", GetType(Double), "#,#0.0"),
                New cGridColDesc("Total X", cGridColDesc.gridColType.price, 2),
                New cGridColDesc("PAT", cGridColDesc.gridColType.price, 3),
                New cGridColDesc("% Total.", cGridColDesc.gridColType.percent, 2),
                New cGridColDesc("Tx. Mq.", cGridColDesc.gridColType.coef, 8),
               New cGridColDesc("% Marge", cGridColDesc.gridColType.percent, 8),
                New cGridColDesc("P.X.M.", cGridColDesc.gridColType.price, 8),
                New cGridColDesc("Tx. pénétr.", cGridColDesc.gridColType.percent, 2),
               New cGridColDesc("idMod", cGridColDesc.gridColType.UINT, 1),
               New cGridColDesc("idCoul", cGridColDesc.gridColType.UINT, 1),
               New cGridColDesc("tva", cGridColDesc.gridColType.coef, 1),
               New cGridColDesc("pvHT", cGridColDesc.gridColType.price, 3)
    }
#End Region

End Class
