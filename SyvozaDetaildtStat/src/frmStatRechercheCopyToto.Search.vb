' Builds and reorganizes the statistics result grid for purchases, sales, or both combined. A
' search first checks the product filter and resets per-search state. FillGrid then picks one data
' view from the stat type and the cumulation, unsold-articles, customer-type, shop, vendor and
' client options, fills the dataset with that view and copies each row into fgResult with derived
' unit prices and ratios. ChangeGroupingOrder rearranges those same rows either as a flat sorted
' list or as a tree grouped by category and/or supplier, with ratios recomputed on the node rows.
' The vendor and client pickers set _idVendeur and _idClient, which steer view selection on the
' next search.
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBaseGrid
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slCommun

Partial Public Class frmStatRechercheCopyToto
    Inherits frmBaseRech

#Region "   Tri   "

    ''' <summary>
    ''' Switches fgResult between a flat list (groupMode 0) and an outline grouped on Catégorie
    ''' and/or Fournisseur. It clears the previous total rows first so that totals are rebuilt for
    ''' the new layout. Redraw suspension, the wait cursor, the final expand level and the selection
    ''' are handled only when neither printingMode nor searchingMode is set.
    ''' </summary>
    Private Sub ChangeGroupingOrder(ByVal groupMode As GroupColsEnum)
        With fgResult
            If Not printingMode And Not searchingMode Then
                Cursor.Current = Cursors.WaitCursor
                .BeginUpdate()
            End If
            ClearTotalRows()
            If groupMode = 0 Then

                ' Move to Catégorie's index from a lower index places Fournisseur where Catégorie
                ' was and shifts Catégorie one step left, so Fournisseur ends up just after it.
                If .Cols("Fournisseur").Index < .Cols("Catégorie").Index Then
                    .Cols("Fournisseur").Move(.Cols("Catégorie").Index)
                End If

                ' The six identity columns are placed at indexes 0 to 5 in this fixed order, which
                ' undoes the layout built by the tree branch.
                .Cols("Numéro").Move(0)
                .Cols("Code EAN").Move(1)
                .Cols("Modèle").Move(2)
                .Cols("Observation").Move(3)
                .Cols("Référence").Move(4)
                .Cols("Sous catégorie").Move(5)

                isTreeMode = False

                If dataRows Then
                    ComputeTotal()
                End If

                ' The sort range spans columns 2 and 7 over the data rows only, so header and
                ' total rows stay where they are.
                Dim crTogroup As CellRange = fgResult.GetCellRange(firstDataRow, 7, lastDataRow, 2)
                .Sort(SortFlags.Ascending, crTogroup)
            Else
                ' Guarded by isTreeMode so the identity columns are moved only once when leaving
                ' the flat layout. Each Move(7) takes the current first column, so after six
                ' moves they keep their order at indexes 2 to 7, and Catégorie and Fournisseur,
                ' the grouping columns, are at 0 and 1.
                If Not isTreeMode Then
                    .Cols("Numéro").Move(7)
                    .Cols("Code EAN").Move(7)
                    .Cols("Modèle").Move(7)
                    .Cols("Observation").Move(7)
                    .Cols("Référence").Move(7)
                    .Cols("Sous catégorie").Move(7)
                End If

                ' For supplier-first modes, Fournisseur is moved onto Catégorie's index when it
                ' sits to the right, which puts it first and Catégorie second. The else branch
                ' does the mirror move for category-first modes.
                If groupMode = GroupColsEnum.fourn Or groupMode = GroupColsEnum.fournCat Then
                    If (.Cols("Fournisseur").Index > .Cols("Catégorie").Index) Then
                        .Cols("Fournisseur").Move(.Cols("Catégorie").Index)
                    End If
                    ' this is to keep the fournislist ordered
                    .Sort(SortFlags.Ascending, .Cols("Fournisseur").Index)
                Else
                    If (.Cols("Catégorie").Index > .Cols("Fournisseur").Index) Then
                        .Cols("Catégorie").Move(.Cols("Fournisseur").Index)
                    End If
                    ' this is to keep the catlist ordered
                    .Sort(SortFlags.Ascending, .Cols("Catégorie").Index)
                End If

                ' A second sort over columns 0 to 10 orders the rows by the grouping columns
                ' first, so equal keys are contiguous before the totals are built.
                Dim crTogroup As CellRange = fgResult.GetCellRange(firstDataRow, 0, lastDataRow, 10)
                .Sort(SortFlags.Ascending, crTogroup)

                ' The outline is anchored on column 0, which now holds the first grouping column.
                ' Level 0 totals are always refreshed, and level 1 totals only in the two-level
                ' modes catFourn and fournCat.
                If dataRows Then
                    ComputeTotal()
                    .Tree.Column = 0

                    ' Categ total row
                    RefreshTotal("{0}", 0)

                    ' Fourn total row
                    If (groupMode = GroupColsEnum.catFourn Or groupMode = GroupColsEnum.fournCat) Then
                        RefreshTotal("{0}", 1)
                    End If
                End If

                isTreeMode = True

                ' Each node row gets its ratio columns recomputed from that row's own values
                ' instead of keeping what the total refresh left there. A zero denominator gives
                ' 0. For example, col 19 = 500 and col 24 = 100 give col 14 = 5.
                Dim thr As Row
                For i As Integer = firstDataRow To lastDataRow
                    If .Rows(i).IsNode Then
                        thr = fgResult.Rows(i)
                        thr(14) = If(CDbl(thr(24)) = 0, 0, CDbl(thr(19)) / CDbl(thr(24)))
                        thr(12) = If(CDbl(thr(22)) = 0, 0, CDbl(thr(47)) / CDbl(thr(22)))
                        thr(15) = If(CDbl(thr(47)) = 0, 0, CDbl(thr(52)) / CDbl(thr(47)))
                        thr(17) = If(CDbl(thr(53)) = 0, 0, CDbl(thr(19)) / CDbl(thr(53)))
                        thr(48) = If(CDbl(thr(22)) = 0, 0, CDbl(thr(24)) / CDbl(thr(22)))
                    End If
                Next
            End If

            ' Column widths are recomputed unless the keep-width button is pressed. Row heights
            ' are always recomputed.
            If Not (cmd_keep_col_width.Pressed) Then .AutoSizeCols()
            .AutoSizeRows()

            If Not printingMode And Not searchingMode Then
                .EndUpdate()
                If dataRows Then DisplayTotalCorrectly()
                ' Show(1) followed by Show(0) leaves the outline at level 0, so only the top group
                ' rows are visible.
                .Tree.Show(1)
                .Tree.Show(0)
                fgResult.Select(firstDataRow, 0)

                fgResult.Select()
                Cursor.Current = Cursors.Default
            End If
        End With
    End Sub

#End Region

#Region "     Selection Vendeur     "

    ''' <summary>
    ''' The vendor picker is shown only for sales stats when exactly one shop is selected or only
    ''' one shop exists, and the customer-type filter is not GcOnly. In every other case both the
    ''' button and its label are hidden.
    ''' </summary>
    Private Sub UpdateVendeurVisibility()
        If _typeStat = TypeStatEnum.cStatVente Then
            If gMagSelector.SelectedElemCount = 1 Or gMagSelector.ElemCount = 1 Then
                btVendeur.Visible = Not (UcGCFilterTypeVente.SelectedMode = GCFilterMode.GcOnly)
                lblVendeur.Visible = Not (UcGCFilterTypeVente.SelectedMode = GCFilterMode.GcOnly)
            Else
                btVendeur.Visible = False
                lblVendeur.Visible = False
            End If
        Else
            btVendeur.Visible = False
            lblVendeur.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The date selector is stored before R_GetVendeursStatVente runs. Each reader row gives the
    ''' name from column 1 and the id from column 0.
    ''' </summary>
    Private Sub SelectVendeur()
        Dim lstVendeur As New ArrayList
        ucDateVSel.Store()
        Using pe As New cProcExec("R_GetVendeursStatVente")
            Dim srd As SqlClient.SqlDataReader = pe.ExecReader
            While srd.Read()
                lstVendeur.Add(New ListItem(srd.GetString(1), srd.GetInt32(0)))
            End While
            srd.Close()
            srd = Nothing
        End Using

        If lstVendeur.Count = 0 Then
            SyvozaMessage.Show("Aucun vendeur disponible pour ce filtre", "Statistiques", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The "TOUS" entry with id -1 is put first so the user can return to all vendors.
            ' Cancelling the dialog keeps the previous _idVendeur.
            lstVendeur.Insert(0, New ListItem("TOUS", -1))
            Using l As New frmList
                If l.ShowDialog("Selection vendeur", lstVendeur, "Value", "ID") = DialogResult.OK Then
                    _idVendeur = CInt(l.ResultValue)
                    If _idVendeur = -1 Then
                        lblVendeur.Text = "Tous vendeurs"
                    Else
                        lblVendeur.Text = l.Result
                    End If
                    ' A new vendor choice calls EnableActionButtons(False) right after it is made.
                    EnableActionButtons(False)
                End If
            End Using
        End If

        ' The customer-type filter can be used only while all vendors (-1) are selected. This is
        ' evaluated even when the list was empty or the dialog was cancelled.
        If _idVendeur = -1 Then
            UcGCFilterTypeVente.Enabled = True
        Else
            UcGCFilterTypeVente.Enabled = False
        End If

        lstVendeur.Clear()
        lstVendeur = Nothing
    End Sub

    ''' <summary>
    ''' Any customer-type filter change resets both the client and the vendor to -1 (all). The
    ''' client picker is shown only in GcOnly mode, and vendor visibility is then re-evaluated for
    ''' the new mode.
    ''' </summary>
    Private Sub GCChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcGCFilterTypeVente.GCFilterChanged
        btClient.Visible = (UcGCFilterTypeVente.SelectedMode = GCFilterMode.GcOnly)
        lblClients.Visible = btClient.Visible
        _idClient = -1
        lblClients.Text = "Tous clients"
        _idVendeur = -1
        lblVendeur.Text = "Tous vendeurs"
        UpdateVendeurVisibility()
    End Sub

    ''' <summary>
    ''' Clients (FournMags with type 3) are loaded once, ordered by raison_sociale, and kept in
    ''' _lstClient by id. Later calls reuse the cache while it is not empty.
    ''' </summary>
    Private Sub SelectClient()
        If _lstClient.Count = 0 Then

            Using oDC As New dcStatsDataContext(gDBConfigMgr.cxString)

                _lstClient = (From c In oDC.FournMags
                        Where c.type = 3
                        Select c.id, c.raison_sociale
                        Order By raison_sociale).ToDictionary(Function(x) x.id, Function(y) y.raison_sociale)

            End Using
        End If

        Using l As New frmList
            ' The cancel button is labelled "Tous", so cancelling resets the choice to all clients
            ' (-1) instead of keeping the previous one.
            l.CancelButtonLabel = "Tous"
            If l.ShowDialog("Sélection client", _lstClient.ToList, "Value", "key") = DialogResult.OK Then
                _idClient = CInt(l.ResultValue)
                lblClients.Text = l.Result
            Else
                _idClient = -1
                lblClients.Text = "Tous clients"
            End If
        End Using
    End Sub

#End Region

#Region "     Recherche   Remplissage   "

    ''' <summary>
    ''' Resets per-search state before the base search runs. The category and supplier lists are
    ''' cleared, and the unsold-articles option forces per-article mode (chkNoCumul). The separate
    ''' retro-quantity column is shown only for non-sales stats, and only when retro is excluded.
    ''' </summary>
    Protected Overrides Sub OnStartSearch()
        clearGridOnFill = True
        _catlist.Clear()
        _fournList.Clear()
        ' Les ventes diverses (modèle 0) de la recherche précédente ne comptent plus.
        _pvtDivers = 0
        _patDivers = 0
        If chkArticlesNonVendus.Checked Then
            chkNoCumul.Checked = True
        End If
        If _typeStat <> TypeStatEnum.cStatVente Then
            fgResult.Cols(StatCols.cStatAExcludeRetro).Visible = chkStatAExcludeRetro.Checked
        End If
        MyBase.OnStartSearch()
    End Sub

    ''' <summary>
    ''' IdArt -2 means a malformed barcode and aborts the search. -1 means no single article, so the
    ''' grid search goes on. Any other id opens that article's stats and skips the grid search.
    ''' </summary>
    Protected Overrides Function PreProcessSearch() As Boolean
        Select Case UcProdFilter1.IdArt
            Case -2
                SyvozaMessage.Show("Format de code barre erroné", "Erreur", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Case -1
                Return True
            Case Else
                ViewStatArticle(UcProdFilter1.IdArt)
                Return False
        End Select
    End Function

    ''' <summary>
    ''' The chosen grouping is saved in idGroup and the combo is reset to 0 before filling. For
    ''' combined stats the second kind is appended to the first, and the returned count covers only
    ''' the first CreateResultGrid call. Each date selector is stored just before its own fill.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim res As Integer

        idGroup = cbGroupement.SelectedIndex
        cbGroupement.SelectedIndex = 0

        Select Case _typeStat

            Case TypeStatEnum.cStatAchat
                ucDateASel.Store()

                res = CreateResultGrid(TypeStatEnum.cStatAchat)

            Case TypeStatEnum.cStatVente
                ucDateVSel.Store()

                res = CreateResultGrid(TypeStatEnum.cStatVente)
                DisplayArtNonVendusCols()

            Case TypeStatEnum.cStatAchatVente
                ucDateASel.Store()

                res = CreateResultGrid(TypeStatEnum.cStatAchat)

                ucDateVSel.Store()
                AppendResultGrid(TypeStatEnum.cStatVente)

            Case TypeStatEnum.cStatVenteAchat
                ucDateVSel.Store()

                res = CreateResultGrid(TypeStatEnum.cStatVente)

                ucDateASel.Store()
                AppendResultGrid(TypeStatEnum.cStatAchat)

        End Select

        DisplayNoCumulCols()

        ' The supplier column appears only when no supplier filter is active and
        ' Utils.CanShowFourn allows it.
        fgResult.Cols(StatCols.cFournName).Visible = Not UcProdFilter1.HasFournFilter AndAlso
            Utils.CanShowFourn()

        ' Stock column groups are added only when their menu entry is on and the unsold-articles
        ' mode is off. Depot stocks also need at least one entrepot, and
        ' _has_stock_entrepot_filled records whether they were added.
        If Not chkArticlesNonVendus.Checked AndAlso _colGroupValues(ColMenu.Stocks) Then
            AppendStockCols()
        End If
        If Not chkArticlesNonVendus.Checked AndAlso _colGroupValues(ColMenu.StockDepots) AndAlso _entrepots.Count <> 0 Then
            AppendStockDepotCols()
            _has_stock_entrepot_filled = True
        Else
            _has_stock_entrepot_filled = False
        End If
        If Not chkArticlesNonVendus.Checked AndAlso _colGroupValues(ColMenu.StockCommande) Then
            AppendStockComCols()
        End If

        Return res
    End Function

    ''' <summary>
    ''' Purchase stats use the per-article view when chkNoCumul is checked. Sales-then-purchase
    ''' always uses the general sales view. Pure sales uses the vendor views only when a specific
    ''' vendor is chosen. Any other stat type gives Nothing.
    ''' </summary>
    Private Function GetWorkingDataView(ByVal stat As TypeStatEnum) As C1.Data.C1DataView
        Select Case stat
            Case TypeStatEnum.cStatAchat, TypeStatEnum.cStatAchatVente
                If chkNoCumul.Checked Then
                    Return dvRechStatAArt
                Else
                    Return dvRechStatA
                End If
            Case TypeStatEnum.cStatVenteAchat
                Return GetVenteDataView()
            Case TypeStatEnum.cStatVente
                If _idVendeur = -1 Then
                    Return GetVenteDataView()
                ElseIf chkNoCumul.Checked Then
                    Return dvRechStatVVendeurArt
                Else
                    Return dvRechStatVVendeur
                End If
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' The view is picked from a tree of conditions. With chkNoCumul checked, unsold mode off,
    ''' Global mode and one shop selected, the result is dvRechStatVArtUnMagToto. In GcOnly mode, a
    ''' chosen client selects the client-specific view. Nothing is returned when no branch matches
    ''' the selected mode.
    ''' </summary>
    Private Function GetVenteDataView() As C1.Data.C1DataView
        If chkNoCumul.Checked Then
            If chkArticlesNonVendus.Checked Then
                If chkArticlesNonVendusAvecStocks.Checked Then
                    Return dvRechStatVArtSansVentesAvecStocks
                Else
                    Return dvRechStatVArtSansVentes
                End If
            Else
                Select Case UcGCFilterTypeVente.SelectedMode
                    Case GCFilterMode.Global
                        If gMagSelector.SelectedElemCount = 1 Then
                            Return dvRechStatVArtUnMagToto
                        Else
                            Return dvRechStatVArt
                        End If

                    Case GCFilterMode.GcDescludGc
                        If gMagSelector.SelectedElemCount = 1 Then
                            Return dvRechStatVArtHorsGCUnMagToto
                        Else
                            Return dvRechStatVArtHorsGC
                        End If

                    Case GCFilterMode.GcOnly
                        If _idClient = -1 Then
                            Return dvRechStatVArtGC
                        Else
                            Return dvRechStatVArtGCClient
                        End If
                End Select
            End If
        Else
            Select Case UcGCFilterTypeVente.SelectedMode
                Case GCFilterMode.Global
                    Return dvRechStatV

                Case GCFilterMode.GcDescludGc
                    Return dvRechStatVHorsGC

                Case GCFilterMode.GcOnly
                    If _idClient = -1 Then
                        Return dvRechStatVGC
                    Else
                        Return dvRechStatVGCClient
                    End If
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The dataset is cleared and refilled with only the current view's table. Then one grid row is
    ''' added per view row, and the view row count is returned.
    ''' </summary>
    Private Function CreateResultGrid(ByVal stat As TypeStatEnum) As Integer

        _currentDv = GetWorkingDataView(stat)

        BeginDatabaseSearch()

        If stat = TypeStatEnum.cStatAchat Then
            SetStatusInfo("Recherche des statistiques achat.")
        Else
            SetStatusInfo("Recherche des statistiques de vente.")
        End If

        DSRechStat.Clear()
        DSRechStat.Fill(New String() {_currentDv.TableViewName})
        EndDatabaseSearch()

        Dim r As C1.Data.C1DataRow
        Dim thr As Row
        Dim idMod As Integer
        Dim pa, pv, quantite As Double
        If stat = TypeStatEnum.cStatAchat Then
            SetStatusInfo("Mise en place des statistiques achat.")
        Else
            SetStatusInfo("Mise en place des statistiques de vente.")
        End If
        For i As Integer = 0 To _currentDv.Count - 1
            ' Dividing by Count gives a fraction from 0 up to just below 1 for the progress bar.
            StepProgressBar(i / _currentDv.Count)

            r = _currentDv(i)
            thr = fgResult.Rows.Add()

            idMod = CInt(r("idMod"))
            thr(StatCols.IdMod) = idMod
            thr(StatCols.cFournName) = r("fourn")
            thr(StatCols.cArtName) = r("nomMod")
            thr(StatCols.cArtCat) = r("cat")
            thr(StatCols.cArtSCat) = r("scat")
            thr(StatCols.cObsMod) = r("obsMod")
            thr(StatCols.cRefMod) = r("refMod")
            thr(StatCols.IDCAT) = r("idCat")
            thr(StatCols.IDFOURN) = r("idFourn")

            ' Article-level fields (id, EAN, colour, size, length) are copied only in per-article
            ' mode.
            If chkNoCumul.Checked Then
                thr(StatCols.cArt) = r("idArt")
                thr(StatCols.CodeEAN) = r("codeB_EAN")
                thr(StatCols.cArtColor) = r("couleur")
                thr(StatCols.cArtTail) = r("taille")
                thr(StatCols.cArtLong) = r("longueur")
            End If

            pa = r("pa")
            pv = r("pv")

            ' In combined mode the quantity includes retro quantity: qtt 10 with qttRetro -2 gives
            ' 8. With retro excluded, the quantity stays 10 and -2 goes to its own column.
            If stat = TypeStatEnum.cStatAchat Then
                If chkStatAExcludeRetro.Checked Then
                    quantite = CDec(r("qtt"))
                    thr(StatCols.cStatAExcludeRetro) = r("qttRetro")
                Else
                    quantite = CDec(r("qtt")) + CDec(r("qttRetro"))
                End If

                ' A zero quantity cannot give an average price. In per-article mode the article's
                ' last purchase price from GetDernierPA is used instead, otherwise 0.
                If quantite = 0 Then
                    If chkNoCumul.Checked Then
                        thr(StatCols.cStatPaUnitaireMoy) = GetDernierPA(CLng(r("idArt")))
                    Else
                        thr(StatCols.cStatPaUnitaireMoy) = 0
                    End If
                Else
                    thr(StatCols.cStatPaUnitaireMoy) = Math.Abs(pa / quantite)
                End If

                ' Column 15 holds pv/pa, with 0 when pa is 0. For example, pa 200 and pv 500 give
                ' 2.5.
                If pa = 0 Then
                    thr(15) = 0
                Else
                    thr(15) = pv / pa
                End If

                thr(StatNotVisible.cStatPa) = pa
                thr(StatNotVisible.cStatPv) = pv
                thr(StatCols.cStatTotalVenteHorsRemiseHorsTVA) = pv
                thr(22) = quantite
                thr(StatNotVisible.cStatPremDate) = r("prem")
                thr(StatNotVisible.cStatDernDate) = r("dern")
                thr(StatNotVisible.cStatLastQttRecue) = r("lastQttRecue")

            Else
                quantite = CDec(r("qtt"))
                If quantite = 0 Then
                    thr(StatCols.cStatPuUnitaire) = 0

                    If chkNoCumul.Checked Then
                        thr(StatCols.cStatPaUnitaireMoy) = GetDernierPA(CLng(r("idArt")))
                    Else
                        thr(StatCols.cStatPaUnitaireMoy) = 0
                    End If
                Else
                    ' Math.Abs keeps unit prices positive for returns: pv -60 with quantity -3
                    ' gives 20.
                    thr(StatCols.cStatPuUnitaire) = Math.Abs(pv / quantite)
                    thr(StatCols.cStatPaUnitaireMoy) = Math.Abs(pa / quantite)
                End If

                If pa = 0 Then
                    thr(StatCols.cStatMargBrute) = 0
                Else
                    thr(StatCols.cStatMargBrute) = pv / pa
                End If

                thr(StatNotVisible.cStatPa) = pa
                thr(StatCols.cStatPa) = pa
                thr(StatNotVisible.cStatPv) = pv
                thr(StatCols.cStatQtt) = quantite


                If Not chkArticlesNonVendus.Checked Then
                    thr(StatCols.cStatPremDate) = r("prem")
                    thr(StatCols.cStatDernDate) = r("dern")
                    ' The pre-tax amount removes VAT from pv: pv 120 at tva 20 gives 100, and the
                    ' HT margin is then 100 - pa.
                    thr(StatCols.cStatPTDB) = pv / (1 + CDbl(r("tva")) / 100)
                    thr(StatCols.cStatMargHT) = CDbl(thr(StatCols.cStatPTDB)) - pa

                    Dim remise As Double = CDbl(r("remise"))
                    thr(StatCols.cStatTotMag) = remise

                    ' The discount rate is taken on the pre-discount total: remise 30 with pv 120
                    ' gives 30 / 150 = 0.2. A zero sum gives 0.
                    thr(StatCols.cStatRemise) = If(pv + remise = 0, 0, remise / (pv + remise))
                End If

                ' Amounts for model 0 (miscellaneous sales) are kept in _pvtDivers and _patDivers.
                ' These are assigned, not added, so a later row with idMod 0 replaces an earlier
                ' one.
                If idMod = 0 Then
                    _pvtDivers = pv
                    _patDivers = pa
                End If

                ' Last-order columns are filled only when the prepare-order button is visible and
                ' the current view is listed in _viewsWithDerniereCommande. A packaging of zero is
                ' stored as 1.
                If btPrepareCommande.Visible And _viewsWithDerniereCommande.Contains(_currentDv.TableViewName) Then
                    thr(DernieresCommandesCols.LastDateCom) = r("LastDateCom")
                    thr(DernieresCommandesCols.LastQttCom) = r("LastQttCom")
                    thr(DernieresCommandesCols.LastDateLivr) = r("LastDateLivr")
                    thr(DernieresCommandesCols.LastQttLivr) = r("LastQttLivr")
                    Dim conditionnement As Decimal = r("conditionnement")
                    thr(DernieresCommandesCols.ArtConditionnement) = IIf(conditionnement = Decimal.Zero, 1, conditionnement)
                End If
            End If

            ' Article criteria are fetched once per model and cached in _hashModCrit, so rows
            ' sharing a model reuse the same value.
            If fgResult.Cols(StatCols.ArtCritere).Visible Then
                If Not _hashModCrit.ContainsKey(idMod) Then
                    _hashModCrit(idMod) = Utils.GetModCrit(idMod)
                End If
                thr(StatCols.ArtCritere) = _hashModCrit.Item(idMod)
            End If
        Next

        Return _currentDv.Count
    End Function

#End Region

End Class
