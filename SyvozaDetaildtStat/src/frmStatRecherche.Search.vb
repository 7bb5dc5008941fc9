' Partial search form for sales statistics: it turns the stat type and the checkboxes into a data
' view name, fills the result grid from it, then reorders columns, sorts and builds subtotal trees
' for the chosen grouping. FillGrid runs one query, or two for the combined current-year and
' previous-year types, with ResetColOrder first so each fill starts from the same column layout
' that ChangeGroupingOrder later rearranges. The seller, client and GC filters share _idVendeur
' and _idClient, where -1 means all. These ids, together with chkNoCumul (one row per article),
' chkDetailMag (one row per store) and chkArticlesNonVendus, decide both the view name and the
' tree levels.
Imports System.Data.SqlClient
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slStock
Imports Syvoza.slBons
Imports Syvoza.slStVt
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.Detail.dtStat.EStats
Imports C1.Win.C1FlexGrid

Partial Public Class frmStatRecherche
    Inherits frmBaseRech

#Region "Affichage des colonnes"
    ''' <summary>
    ''' In unsold-articles mode there is no sales movement, so the stock, balance and movement
    ''' columns are hidden and the headers of the reused columns 16 and 28 are relabelled.
    ''' </summary>
    Private Sub DisplayArtNonVendusCols()
        'Articles jamais vendus
        Me.fgResult.Cols(35).Visible = Not chkArticlesNonVendus.Checked   'Stock au ...
        Me.fgResult.Cols(36).Visible = Not chkArticlesNonVendus.Checked   'Total Stock
        Me.fgResult.Cols(33).Visible = Not chkArticlesNonVendus.Checked   'Solde 1
        Me.fgResult.Cols(34).Visible = Not chkArticlesNonVendus.Checked   'Solde 2
        Me.fgResult.Cols(31).Visible = Not chkArticlesNonVendus.Checked   'Mouvement 1
        Me.fgResult.Cols(32).Visible = Not chkArticlesNonVendus.Checked   'Mouvement 2
        Me.fgResult.Cols(17).Visible = Not chkArticlesNonVendus.Checked   'Stock à date
        Me.fgResult.Cols(37).Visible = Not chkArticlesNonVendus.Checked   'Stock actuel
        Me.fgResult.Cols(38).Visible = Not chkArticlesNonVendus.Checked   'Stock confirmé
        Me.fgResult.Cols(18).Visible = Not chkArticlesNonVendus.Checked   'Stock jour correction

        If chkArticlesNonVendus.Checked Then
            ' Row 1 holds the headers; in this mode column 16 carries stock instead of quantity
            ' sold, and column 28 a total price instead of revenue.
            fgResult(1, 16) = "Stock" 'Stock à date
            fgResult(1, 28) = "P. Total"
        Else
            fgResult(1, 16) = "Vente" 'Vente
            fgResult(1, 28) = "C.A. TTC"
            ' The column menu decides again which of the columns shown above stay visible.
            PrepareGrid2()
        End If
    End Sub

    ''' <summary>
    ''' Puts Fournisseur before Catégorie and the article identifiers back at positions 0 to 2,
    ''' undoing the moves made by ChangeGroupingOrder.
    ''' </summary>
    Private Sub ResetColOrder()
        With fgResult
            ' Moving to Catégorie's index inserts Fournisseur just before it: with Catégorie at 4
            ' and Fournisseur at 6, Fournisseur goes to 4 and Catégorie shifts to 5.
            If .Cols("Fournisseur").Index > .Cols("Catégorie").Index Then
                .Cols("Fournisseur").Move(.Cols("Catégorie").Index)
            End If
            ' The moves run in order 0, 1, 2, so each column lands right after the one moved
            ' before it.
            .Cols("Numéro").Move(0)
            .Cols("Code EAN").Move(1)
            .Cols("Image").Move(2)
        End With
    End Sub

    ''' <summary>
    ''' Grouping value 0 means no grouping. Otherwise the leading grouping column is moved ahead of
    ''' the other one and rows are sorted by it. Totals are then rebuilt, and the ratio columns of
    ''' the subtotal rows are recomputed from their summed parts.
    ''' </summary>
    Private Sub ChangeGroupingOrder()
        Dim grouping As GroupColsEnum = CType(cbGroupement.SelectedValue, GroupColsEnum)

        With fgResult
            ' Wait cursor and BeginUpdate are skipped in printing or searching mode; the matching
            ' EndUpdate block at the end is skipped under the same condition.
            If Not printingMode And Not searchingMode Then
                Cursor.Current = Cursors.WaitCursor
                .BeginUpdate()
            End If

            ' Old total rows are cleared before sorting so they are neither sorted among the data
            ' rows nor counted again by ComputeTotal.
            MyBase.ClearTotalRows()

            If CInt(grouping) = 0 Then
                If .Cols("Fournisseur").Index > .Cols("Catégorie").Index Then
                    .Cols("Fournisseur").Move(.Cols("Catégorie").Index)
                End If
            ElseIf grouping = GroupColsEnum.fourn Or grouping = GroupColsEnum.fournCat Then
                If .Cols("Fournisseur").Index > .Cols("Catégorie").Index Then
                    .Cols("Fournisseur").Move(.Cols("Catégorie").Index)
                End If
                .Sort(SortFlags.Ascending, .Cols("Fournisseur").Index)
            Else
                If .Cols("Catégorie").Index > .Cols("Fournisseur").Index Then
                    .Cols("Catégorie").Move(.Cols("Fournisseur").Index)
                End If
                .Sort(SortFlags.Ascending, .Cols("Catégorie").Index)
            End If

            ' In per-article mode the sort keys are the article columns; in per-model mode they
            ' run up to column 13.
            If chkNoCumul.Checked Then
                If CInt(grouping) = 0 Then
                    .Cols("Numéro").Move(0)
                    .Cols("Code EAN").Move(1)
                    .Cols("Image").Move(2)
                    ' Without grouping, rows are sorted by column 0, which now holds Numéro.
                    .Sort(SortFlags.Ascending, 0)
                Else
                    .Cols("Numéro").Move(5)
                    .Cols("Code EAN").Move(5)
                    .Cols("Image").Move(5)
                    ' Sorting a cell range uses its columns 0 to 5 as keys from left to right, so
                    ' rows order by the grouping columns first and then by the article columns
                    ' placed there.
                    Dim rgArt As CellRange = fgResult.GetCellRange(firstDataRow, 0, lastDataRow, 5)
                    .Sort(SortFlags.Ascending, rgArt)
                End If
            Else
                .Cols("Numéro").Move(13)
                .Cols("Code EAN").Move(13)
                .Cols("Image").Move(13)
                Dim rgMod As CellRange = fgResult.GetCellRange(firstDataRow, 0, lastDataRow, 13)
                .Sort(SortFlags.Ascending, rgMod)
            End If

            ' Totals and tree levels are built only when the search returned data rows.
            If dataRows <> 0 Then
                ComputeTotal()
                If CInt(grouping) = 0 Then
                    If chkNoCumul.Checked Then
                        If chkDetailMag.Checked Then
                            .Tree.Column = 0
                            RefreshTotal("{0}", 0)
                        End If
                    ElseIf chkDetailMag.Checked Then
                        RefreshTotal("{0}", .Cols("Modèle").Index)
                        .Tree.Show(.Cols("Modèle").Index)
                    End If
                Else
                    RefreshTotal("{0}", 0)
                    ' Two-level groupings get a second total level on column 1, where the second
                    ' grouping column now sits.
                    If grouping = GroupColsEnum.catFourn Or grouping = GroupColsEnum.fournCat Then
                        RefreshTotal("{0}", 1)
                    End If
                    If chkNoCumul.Checked Then
                        If chkDetailMag.Checked Then
                            RefreshTotal("{0}", .Cols("Numéro").Index)
                            .Tree.Show(.Cols("Numéro").Index)
                        Else
                            .Tree.Show(1)
                        End If
                    ElseIf chkDetailMag.Checked Then
                        RefreshTotal("{0}", .Cols("Modèle").Index)
                        .Tree.Show(.Cols("Modèle").Index)
                    Else
                        .Tree.Show(1)
                    End If
                End If

                ' A tree exists whenever rows are grouped or split per store; plain ungrouped
                ' results keep a flat list.
                MyBase.isTreeMode = CInt(grouping) <> 0 OrElse chkDetailMag.Checked
                If MyBase.isTreeMode Then
                    For Each nodeRow As Row In MyBase.NodeRows()
                        ' Summed ratios are meaningless, so each ratio in a node row is rebuilt as
                        ' the quotient of its summed parts, or 0 when the divisor is 0. With 1200
                        ' in column 28 (revenue) and 40 in column 16 (quantity sold), column 27
                        ' becomes 30.
                        nodeRow(27) = If(CDbl(nodeRow(16)) <> 0, CDbl(nodeRow(28)) / CDbl(nodeRow(16)), 0)
                        nodeRow(20) = If(CDbl(nodeRow(14)) <> 0, CDbl(nodeRow(21)) / CDbl(nodeRow(14)), 0)
                        nodeRow(23) = If(CDbl(nodeRow(21)) <> 0, CDbl(nodeRow(22)) / CDbl(nodeRow(21)), 0)
                        nodeRow(30) = If(CDbl(nodeRow(29)) <> 0, CDbl(nodeRow(28)) / CDbl(nodeRow(29)), 0)
                        nodeRow(19) = If(CDbl(nodeRow(14)) <> 0, CDbl(nodeRow(16)) / CDbl(nodeRow(14)), 0)
                    Next

                    If chkDetailMag.Checked Then
                        ' With per-store detail, every node row followed by a data row gets the
                        ' columns left of Magasin copied from that first child. The node then
                        ' shows the identifiers of its article or model, and the bounds check
                        ' keeps a last node from reading past the grid.
                        For Each magRow As Row In MyBase.NodeRows().Where(Function(x) x.Index + 1 < .Rows.Count AndAlso Not .Rows(x.Index + 1).IsNode)
                            For col As Integer = 0 To .Cols("Magasin").Index - 1
                                magRow(col) = fgResult(magRow.Index + 1, col)
                            Next
                        Next
                    End If
                End If
            End If

            .AutoSizeCols()
            .AutoSizeRows()

            If Not printingMode And Not searchingMode Then
                .EndUpdate()
                If dataRows <> 0 Then
                    MyBase.DisplayTotalCorrectly()
                End If
                ' The outline is shown to level 1 and then to level 0, leaving the grid collapsed
                ' at the top level.
                .Tree.Show(1)
                .Tree.Show(0)
                fgResult.Select(firstDataRow, 0)
                fgResult.Select()
                Cursor.Current = Cursors.Default
            End If
        End With
    End Sub
#End Region

#Region "Filtre"
    ''' <summary>
    ''' The seller filter is offered only for the current-year stat, with exactly one store selected
    ''' or available, and never when the GC filter is set to a GC type.
    ''' </summary>
    Private Sub UpdateVendeurVisibility()
        If _typeStat = TypeStatEnum.statVenteAnCourant Then
            If gMagSelector.SelectedElemCount = 1 Or gMagSelector.ElemCount = 1 Then
                btVendeur.Visible = Not UcGCFilter1.IsTypeGC
                lblVendeur.Visible = Not UcGCFilter1.IsTypeGC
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
    ''' Lets the user pick one seller or all. Choosing a specific seller disables the GC filter,
    ''' since the seller views picked in GetWorkingDataView ignore it.
    ''' </summary>
    Private Sub SelectVendeur()

        ucDateVSel.Store()

        Dim lst As ArrayList = New ArrayList()
        Using cmd As New cProcExec("R_GetVendeursStatVente")

            Dim rd As SqlDataReader
            rd = cmd.ExecReader()
            While rd.Read
                ' The reader's column 1 gives the displayed name and column 0 the seller id.
                lst.Add(New ListItem(rd.GetString(1), rd.GetInt32(0)))
            End While
            rd.Close()
            rd = Nothing
        End Using

        If lst.Count = 0 Then
            SyvozaMessage.Show("Aucun vendeur disponible pour ce filtre", "Statistiques", , MessageBoxIcon.Error)
        Else
            ' The added TOUS entry carries -1, the value that means all sellers everywhere in this
            ' form.
            lst.Insert(0, New ListItem("TOUS", -1)) 'add an option for all vendeurs
            Using lstart As New frmList
                If lstart.ShowDialog("Selection vendeur", lst, "Value", "ID") = Windows.Forms.DialogResult.OK Then
                    _idVendeur = CInt(lstart.ResultValue)
                    If _idVendeur = -1 Then
                        lblVendeur.Text = "Tous vendeurs"
                    Else
                        lblVendeur.Text = lstart.Result
                    End If
                    ' The action buttons are disabled because the shown results no longer match
                    ' the new seller filter.
                    EnableActionButtons(False)
                End If
            End Using
        End If

        ' If the dialog is cancelled, _idVendeur keeps its earlier value and the GC filter state
        ' follows that value.
        If _idVendeur = -1 Then
            Me.UcGCFilter1.Enabled = True
        Else
            Me.UcGCFilter1.Enabled = False
        End If

        lst.Clear()
        lst = Nothing
    End Sub

    ''' <summary>
    ''' A change of GC filter mode resets both the client and the seller to all, so an id picked
    ''' under another mode is not carried into a different view.
    ''' </summary>
    Private Sub GCChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcGCFilter1.GCFilterChanged
        btClient.Visible = Me.UcGCFilter1.SelectedMode = GCFilterMode.ClientOnly 'Montrer le bouton du client que si on sélectionne les clients
        lblClients.Visible = btClient.Visible
        _idClient = -1
        lblClients.Text = "Tous clients"
        _idVendeur = -1
        lblVendeur.Text = "Tous vendeurs"
        UpdateVendeurVisibility()
    End Sub
    ''' <summary>
    ''' The client list is loaded once from FournMags rows of type 3, sorted by name, and kept in
    ''' _lstClient for later calls. Cancelling the dialog, relabelled Tous, means all clients (-1).
    ''' </summary>
    Private Sub SelectClient()
        If _lstClient.Count = 0 Then
            Using cdb As New dcStatsDataContext(gDBConfigMgr.cxString)
                _lstClient = (From c In cdb.FournMags
                                   Where c.type = 3
                                   Order By c.raison_sociale
                              Select c.id, c.raison_sociale).ToDictionary(Of Integer, String)(Function(x) x.id, Function(y) y.raison_sociale)
            End Using
        End If
        Using lstCli As New frmList()
            lstCli.CancelButtonLabel = "Tous"
            If lstCli.ShowDialog("Sélection client", _lstClient.ToList, "Value", "key") = Windows.Forms.DialogResult.OK Then
                _idClient = CInt(lstCli.ResultValue)
                lblClients.Text = lstCli.Result
            Else
                _idClient = -1
                lblClients.Text = "Tous clients"
            End If
        End Using
    End Sub
#End Region

#Region "Recherche"
    ''' <summary>
    ''' Resets per-search state before the base search runs. In unsold-articles mode it forces
    ''' per-article rows, since there are no sales to total per model.
    ''' </summary>
    Protected Overrides Sub OnStartSearch()
        MyBase.clearGridOnFill = True
        _catlist.Clear()
        _fournList.Clear()
        ' Les ventes diverses (modèle 0) de la recherche précédente ne comptent plus.
        _pvtDivers = 0
        _patDivers = 0
        If chkArticlesNonVendus.Checked Then
            chkNoCumul.Checked = True
        End If

        ' Outside the current-year stat, column 15 is shown only when the exclude-retro option is
        ' checked.
        If _typeStat <> TypeStatEnum.statVenteAnCourant Then
            Me.fgResult.Cols(15).Visible = Me.chkStatAExcludeRetro.Checked
        End If

        MyBase.OnStartSearch()
    End Sub

    ''' <summary>
    ''' IdArt is -3 for an unknown article, -2 for a malformed barcode and -1 when no single article
    ''' was entered. Any other value opens that article's statistics instead, and returns False so
    ''' the grid search does not run.
    ''' </summary>
    Protected Overrides Function PreProcessSearch() As Boolean
        Dim sCodeBarre As Long
        sCodeBarre = Me.UcProdFilter1.IdArt 'Comparer avec l'article inexistant

        Select Case sCodeBarre
            Case -3 'Code erroné
                SyvozaMessage.Show("Article inexistant", "Erreur")
                Return False
            Case -2 'non necessaire en normal car deja traite dans changeart. mais protection supplementaire en cas de saisie directe par exemple
                SyvozaMessage.Show("Format de code barre erroné", "Erreur", , MessageBoxIcon.Error)
                Return False
            Case -1 'ok
                Return True
            Case Else
                ViewStatArticle(sCodeBarre)
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Each date selector is stored just before the query that uses its period. For the combined
    ''' types, nRows counts only the first query's rows, and the second period is appended to the
    ''' same grid.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        ResetColOrder()

        Dim nRows As Integer
        Select Case (_typeStat)
            Case TypeStatEnum.statVenteAnClte
                Me.ucDateASel.Store()
                nRows = CreateResultGrid(TypeStatEnum.statVenteAnClte)

            Case TypeStatEnum.statVenteAnCourant
                Me.ucDateVSel.Store()
                nRows = CreateResultGrid(TypeStatEnum.statVenteAnCourant)
                DisplayArtNonVendusCols()

            Case TypeStatEnum.statVenteAnClteCourant
                Me.ucDateASel.Store()
                nRows = CreateResultGrid(TypeStatEnum.statVenteAnClte)
                Me.ucDateVSel.Store()
                AppendResultGrid(TypeStatEnum.statVenteAnCourant)

            Case TypeStatEnum.statVenteAnCourantClte
                Me.ucDateVSel.Store()
                nRows = CreateResultGrid(TypeStatEnum.statVenteAnCourant)
                Me.ucDateASel.Store()
                AppendResultGrid(TypeStatEnum.statVenteAnClte)

        End Select

        ' Stock columns are appended only for sold articles, because the unsold-articles views
        ' already bring their stock data.
        DisplayNoCumulCols()
        If Not chkArticlesNonVendus.Checked Then
            AppendStockCols()
        End If

        Return nRows
    End Function
#End Region

#Region "Recuperation des data"
    ''' <summary>
    ''' Returns the name of the data view to query. Mag variants give one row per store and Art
    ''' variants one row per article. For example, the previous-year stat with per-store detail and
    ''' cumulation kept returns "RechStatMagA".
    ''' </summary>
    Private Function GetWorkingDataView(ByVal stat As TypeStatEnum) As String

        Select Case stat
            Case TypeStatEnum.statVenteAnClte, TypeStatEnum.statVenteAnClteCourant
                'Recuperer les ventes de l'année N/N-1
                If chkDetailMag.Checked Then
                    If chkNoCumul.Checked Then
                        Return "RechStatMagAArt"
                    Else
                        Return "RechStatMagA"
                    End If
                Else
                    If chkNoCumul.Checked Then
                        Return "RechStatAArt"
                    Else
                        Return "RechStatA"
                    End If
                End If

            Case TypeStatEnum.statVenteAnCourantClte
                Return GetVenteDataView()

            ' A specific seller selects the Vendeur views, which have no GC or client variants;
            ' with all sellers the usual sales view applies.
            Case TypeStatEnum.statVenteAnCourant
                'Ventes par vendeur
                If _idVendeur = -1 Then 'tous vendeurs
                    Return GetVenteDataView()
                Else
                    If chkDetailMag.Checked Then
                        If chkNoCumul.Checked Then
                            Return "RechStatMagVVendeurArt"
                        Else
                            Return "RechStatMagVVendeur"
                        End If
                    Else
                        If chkNoCumul.Checked Then
                            Return "RechStatVVendeurArt"
                        Else
                            Return "RechStatVVendeur"
                        End If
                    End If
                End If

            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Unsold-articles mode takes precedence over every other option. After it come per-article or
    ''' per-model rows, then per-store detail, then the GC filter mode. In client mode, -1 selects
    ''' the all-clients view and any other id the single-client view. A mode not listed falls
    ''' through to Nothing.
    ''' </summary>
    Private Function GetVenteDataView() As String
        'Récuperer les ventes de l'année N
        If chkArticlesNonVendus.Checked Then
            If chkArticlesNonVendusAvecStocks.Checked Then
                Return "RechStatVArtSansVentesAvecStocks"
            Else
                Return "RechStatVArtSansVentes"
            End If
        Else
            If chkNoCumul.Checked Then
                If chkDetailMag.Checked Then
                    Select Case Me.UcGCFilter1.SelectedMode
                        Case GCFilterMode.All
                            Return "RechStatMagVArt"
                        Case GCFilterMode.NoneGCOnly
                            Return "RechStatMagVArtHorsGC"
                        Case GCFilterMode.GCOnly 'pas de détail par gc pour articles 
                            Return "RechStatMagVArtGC"
                        Case GCFilterMode.ClientOnly
                            If _idClient = -1 Then 'Vente à l'ensemble des clients
                                Return "RechStatMagVArtClients"
                            Else 'Vente à un client
                                Return "RechStatMagVArtGCClient"
                            End If
                        Case GCFilterMode.Internal
                            Return "RechStatMagVArtInternes"
                    End Select

                Else
                    Select Case Me.UcGCFilter1.SelectedMode
                        Case GCFilterMode.All
                            Return "RechStatVArt"
                        Case GCFilterMode.NoneGCOnly
                            Return "RechStatVArtHorsGC"
                        Case GCFilterMode.GCOnly 'pas de détail par gc pour articles 
                            Return "RechStatVArtGC"
                        Case GCFilterMode.ClientOnly
                            If _idClient = -1 Then 'Vente à l'ensemble des clients
                                Return "RechStatVArtClients"
                            Else 'Vente à un client
                                Return "RechStatVArtGCClient"
                            End If
                        Case GCFilterMode.Internal
                            Return "RechStatVArtInternes"
                    End Select
                End If

            Else

                If chkDetailMag.Checked Then
                    Select Case Me.UcGCFilter1.SelectedMode
                        Case GCFilterMode.All
                            Return "RechStatMagV"
                        Case GCFilterMode.NoneGCOnly
                            Return "RechStatMagVHorsGC"
                        Case GCFilterMode.GCOnly
                            Return "RechStatMagVGC"
                        Case GCFilterMode.ClientOnly
                            If _idClient = -1 Then 'Vente à l'ensemble des clients
                                Return "RechStatMagVClients"
                            Else
                                Return "RechStatMagVGCClient"
                            End If
                        Case GCFilterMode.Internal
                            Return "RechStatMagVInternes"
                    End Select
                Else
                    Select Case Me.UcGCFilter1.SelectedMode
                        Case GCFilterMode.All
                            Return "RechStatV"
                        Case GCFilterMode.NoneGCOnly
                            Return "RechStatVHorsGC"
                        Case GCFilterMode.GCOnly
                            Return "RechStatVGC"
                        Case GCFilterMode.ClientOnly
                            If _idClient = -1 Then 'Vente à l'ensemble des clients
                                Return "RechStatVClients"
                            Else
                                Return "RechStatVGCClient"
                            End If
                        Case GCFilterMode.Internal
                            Return "RechStatVInternes"
                    End Select
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The ordering key matches the row level of the view: idArt per article, otherwise idMod,
    ''' followed by idMag with per-store detail. For example, both options checked give "idArt,
    ''' idMag".
    ''' </summary>
    Private Function GetSortOrder() As String

        Dim s As String
        If chkNoCumul.Checked Then
            s = "idArt"
        Else
            s = "idMod"
        End If

        If chkDetailMag.Checked Then
            s += ", idMag"
        End If
        Return s 'accelère le temps d'affichage
    End Function
#End Region
End Class
