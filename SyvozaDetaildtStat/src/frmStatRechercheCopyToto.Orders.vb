Imports System.Text
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Syvoza.Detail.dtStat.EStats

Partial Public Class frmStatRechercheCopyToto
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region "grid col def"
    ''' <summary>
    ''' Colonnes de _myColList sous les noms de CreateResultGrid : l'article, et les montants,
    ''' quantités et dates d'une statistique de vente.
    ''' </summary>
    Private Enum StatCols
        ''' <summary>
        ''' Each value is the position of a column in _myColList, so the captions come from that
        ''' list and not from these names. For example, 17 is Coef, 18 is C.A. HT, 51 is Remise
        ''' Montant and 53 is PA Total.
        ''' </summary>
        cArt = 0
        CodeEAN = 1
        cArtName = 2
        cObsMod = 3
        cRefMod = 4
        cArtSCat = 5
        cArtCat = 6
        cFournName = 7
        cArtColor = 8
        cArtTail = 9
        cArtLong = 10
        ArtCritere = 11
        cStatPaUnitaireMoy = 12
        ''' <summary>
        ''' Position 13, Prix Vente TTC, has no name in this enum, so the numbering jumps from 12 to
        ''' 14.
        ''' </summary>
        cStatPuUnitaire = 14
        cStatRemise = 16
        cStatMargBrute = 17
        cStatPTDB = 18
        ''' <summary>
        ''' 23 is the Qte Rétro column.
        ''' </summary>
        cStatAExcludeRetro = 23
        cStatQtt = 24
        cStatPremDate = 42
        cStatDernDate = 43
        cStatMargHT = 44
        cStatTotMag = 51
        cStatTotalVenteHorsRemiseHorsTVA = 52
        cStatPa = 53
        IdMod = 54
        IDCAT = 55
        IDFOURN = 56
    End Enum

    ''' <summary>
    ''' Colonnes qu'une statistique de vente ne montre pas sous ces noms : montant d'achat (Achats
    ''' HT), dates et dernière quantité d'achat ; le montant de vente brut va dans C.A. TTC.
    ''' </summary>
    Private Enum StatNotVisible
        ''' <summary>
        ''' These are the purchase-side positions: 19 C.A. TTC, 20 Dernier achat, 21 Dern. Qte, 47
        ''' Achats HT and 49 1er achat.
        ''' </summary>
        cStatPv = 19
        cStatDernDate = 20
        cStatLastQttRecue = 21
        cStatPa = 47
        cStatPremDate = 49
    End Enum

    ''' <summary>
    ''' Dernière commande et dernière livraison du magasin, et colisage (vues "UnMagToto").
    ''' </summary>
    Private Enum DernieresCommandesCols
        ''' <summary>
        ''' Positions 37 to 40 are the columns that PreparationCommande shows only when the current
        ''' view is listed in _viewsWithDerniereCommande.
        ''' </summary>
        LastDateCom = 37
        LastQttCom = 38
        LastDateLivr = 39
        LastQttLivr = 40
        ''' <summary>
        ''' PreparationCommande rounds the ordered quantity up to this packing quantity. A value of
        ''' 0 or less counts as 1.
        ''' </summary>
        ArtConditionnement = 57
    End Enum
#End Region

    Private Sub frmS_CancelPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmS.CancelPressed
        ' ExportArt clears this flag before its loop and checks it after each row, so the cancel
        ' button on frmS ends the export early.
        _SearchCancel = True
    End Sub

    ''' <summary>
    ''' Comparatifs : une ligne que la seconde statistique n'a pas trouvée garde le montant que la
    ''' première a écrit dans la colonne de l'autre (19 C.A. TTC, 47 Achats HT) ; il est effacé.
    ''' </summary>
    Protected Overrides Sub PostFillGrid()
        ' Only the comparison types fill both a sales side and a purchase side, so only they can
        ' leave an amount whose quantity is empty. For example, a row with no Qte Vente (24) has
        ' its C.A. TTC (19) cleared.
        If _typeStat = TypeStatEnum.AchatVente OrElse _typeStat = TypeStatEnum.VenteAchat Then
            For i As Integer = fixedRows To fgResult.Rows.Count - 1
                If fgResult(i, 24) Is Nothing Then fgResult(i, 19) = Nothing
                If fgResult(i, 22) Is Nothing Then fgResult(i, 47) = Nothing
            Next
        End If
        ' The base step runs after the clean-up, so it sees the emptied cells.
        MyBase.PostFillGrid()
    End Sub

#Region "Stock en commande"
    ''' <summary>
    ''' Colonne 46 : reste à livrer des commandes fournisseur des magasins sélectionnés passées
    ''' sur la période des commandes, par article ou par modèle (colonne 0 ou 54).
    ''' </summary>
    Private Sub AppendStockComCols()
        ' When the grid has no data rows, the method returns before any database query is made.
        If fgResult.Rows.Count <= fixedRows Then Return
        SetStatusInfo("Récupération du stock en commande")
        Dim idMags = gMagSelector.SelectedElemListOfInt
        ' One day is added to the end date and the query compares with a strict less-than. This
        ' keeps orders placed at any time on the last selected day.
        Dim dDeb As Date = ucDateComSel.StartDate, dFin As Date = ucDateComSel.EndDate.AddDays(1)
        ' Column 0 holds the article number when totals are not cumulated. Otherwise rows are
        ' matched on the model id in column 54, so the query below must group on the same key.
        Dim keyCol As Integer = If(chkNoCumul.Checked, 0, 54)
        Dim lst As List(Of StockComResult)
        Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
            ' Only order lines whose FournMag has type 1 and whose store is among the selected
            ' stores are counted.
            Dim q = From c In dc.Commandes Join lc In dc.LigneComs On c.id Equals lc.idCom
                    Join f In dc.FournMags On c.idFourn Equals f.id
                    Join a In dc.Articles On lc.idArt Equals a.id
                    Where f.type = 1 AndAlso idMags.Contains(c.idMag) AndAlso c.dateCom >= dDeb AndAlso c.dateCom < dFin
                    Select lc.idArt, a.idMod, lc.quantiteRest
            ' The Group By makes each key unique, so the ToDictionary call below cannot meet a
            ' duplicate key.
            If chkNoCumul.Checked Then
                lst = (From x In q Group By x.idArt Into qtt = Sum(x.quantiteRest)
                       Select New StockComResult With {.id = idArt, .qttRest = qtt}).ToList
            Else
                lst = (From x In q Group By x.idMod Into qtt = Sum(x.quantiteRest)
                       Select New StockComResult With {.id = idMod, .qttRest = qtt}).ToList
            End If
        End Using
        Dim dic = lst.ToDictionary(Function(x) x.id, Function(x) x.qttRest)
        Dim qttRest As Decimal
        For i As Integer = fixedRows To fgResult.Rows.Count - 1
            ' This gives a fraction between 0 and 1. It is 1 on the last row.
            StepProgressBar(i / (fgResult.Rows.Count - 1))
            ' A row with no outstanding order keeps its current value in column 46. The cell is
            ' not set to zero.
            If dic.TryGetValue(CLng(fgResult(i, keyCol)), qttRest) Then fgResult(i, 46) = qttRest
        Next
    End Sub
#End Region

#Region "Dépôts"
    ''' <summary>
    ''' Reconstruit _entrepots (id -> nom, 10 au plus : une colonne Stock Mag chacun, dans l'ordre
    ''' des ids) depuis les ids enregistrés ou choisis, et titre ces colonnes et lblDepots.
    ''' </summary>
    Private Sub RefreshEntrepotLst(ByVal lst As List(Of Integer))
        ' The list is cleared first. An empty or Nothing argument therefore leaves no warehouses
        ' and resets every caption to its default.
        _entrepots.Clear()
        If lst IsNot Nothing AndAlso lst.Count > 0 Then
            Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
                ' The records are sorted by id before Take(10). If 12 warehouses are chosen, the
                ' ten lowest ids are kept and the other two are dropped. The SortedList then keeps
                ' that same id order.
                For Each m In (From f In dc.FournMags Where lst.Contains(f.id) Order By f.id Select f.id, f.raison_sociale).Take(10)
                    _entrepots.Add(m.id, m.raison_sociale)
                Next
            End Using
        End If
        For i As Integer = 0 To 9
            ' Every one of the 10 columns is given a caption again. Columns past the warehouse
            ' count go back to "Stock MagN", so no name from an earlier selection is left behind.
            fgResult.Cols(27 + i).Caption = If(i < _entrepots.Count, "Stock " & _entrepots.Values(i), "Stock Mag" & (i + 1))
        Next
        lblDepots.Text = If(_entrepots.Count = 0, "Aucun dépôt sélectionné", String.Join(", ", _entrepots.Values))
    End Sub

    ''' <summary>
    ''' Coche ou décoche les dépôts parmi les magasins (FournMag de type 2).
    ''' </summary>
    Private Sub SelectEntrepotList()
        ' The selection dialog is built in code and disposed by this Using block. The OK and
        ' Cancel buttons set its DialogResult.
        Using frm As New Form With {.Text = "Dépôts (10 au plus)", .Size = New Size(300, 400), .StartPosition = FormStartPosition.CenterParent,
                                    .FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False}
            Dim lst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim bas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
            Dim btOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim btAnnuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
            bas.Controls.AddRange(New Control() {btAnnuler, btOK})
            frm.Controls.AddRange(New Control() {lst, bas})
            frm.AcceptButton = btOK
            frm.CancelButton = btAnnuler
            Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
                ' Only FournMags of type 2 are listed, sorted by name. A row starts checked when
                ' its id is already in _entrepots, so the current choice is shown.
                For Each m In From f In dc.FournMags Where f.type = 2 Order By f.raison_sociale Select f.id, f.raison_sociale
                    lst.Items.Add(New ListItem(m.raison_sociale, m.id), _entrepots.ContainsKey(m.id))
                Next
            End Using
            ' On Cancel the method returns before RefreshEntrepotLst, so _entrepots and the grid
            ' stay as they were.
            If frm.ShowDialog(Me) <> DialogResult.OK Then Return
            RefreshEntrepotLst(lst.CheckedItems.Cast(Of ListItem).Select(Function(x) x.ID).ToList)
        End Using
        ' This runs again because the Stock Mag columns are shown according to _entrepots.Count,
        ' which may have changed.
        PrepareGrid2()
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' Disponibilités du dépôt (le seul choisi) : son stock moins le reste à livrer des commandes
    ''' qu'il sert, par article ou par modèle, à la place de son stock dans sa colonne, qui borne
    ''' alors les bons internes préparés.
    ''' </summary>
    Private Sub AjoutDisposEntrepot()
        ' _entrepots must hold at least one entry. Its keys are sorted, so with several warehouses
        ' the one with the lowest id is used.
        Dim idDepot As Integer = _entrepots.Keys(0)
        Dim noCumul As Boolean = chkNoCumul.Checked
        ' The key column matches AppendStockComCols: the article number when totals are not
        ' cumulated, and the model id in column 54 otherwise.
        Dim keyCol As Integer = If(noCumul, fgResult.Cols("Numéro").Index, 54)
        Dim dispos As New Dictionary(Of Long, Decimal)
        ' This adds to a running total for each key. For example, a stock of 10 followed by an
        ' outstanding order of -4 leaves an availability of 6.
        Dim ajoute = Sub(id As Long, q As Decimal) dispos(id) = If(dispos.ContainsKey(id), dispos(id), 0D) + q
        Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
            ' First pass: the warehouse's stock, summed by article or by model.
            For Each s In From st In dc.StockMags Join a In dc.Articles On st.idArt Equals a.id
                          Where st.idMag = idDepot Select st.idArt, a.idMod, st.quantite
                ajoute(If(noCumul, s.idArt, s.idMod), s.quantite)
            Next
            ' Second pass: order quantities still to be delivered on orders sent to this warehouse
            ' are subtracted. These include the internal orders that ValidationCommande saves with
            ' the warehouse as idFourn.
            For Each l In From lc In dc.LigneComs Join c In dc.Commandes On lc.idCom Equals c.id
                          Join a In dc.Articles On lc.idArt Equals a.id
                          Where c.idFourn = idDepot AndAlso lc.quantiteRest > 0 Select lc.idArt, a.idMod, lc.quantiteRest
                ajoute(If(noCumul, l.idArt, l.idMod), -l.quantiteRest)
            Next
        End Using
        Dim dispo As Decimal
        For i As Integer = firstDataRow To lastDataRow
            ' Group subtotal rows have no article or model key, so they are skipped.
            If fgResult.Rows(i).IsNode Then Continue For
            ' A key with no stock and no outstanding order gets 0. The value replaces the first
            ' warehouse stock column (27).
            fgResult(i, 27) = If(dispos.TryGetValue(CLng(fgResult(i, keyCol)), dispo), dispo, 0D)
        Next
        fgResult.Cols(27).Visible = True
        ' PreparationCommande reads this flag to decide whether an internal order can be offered.
        _has_stock_entrepot_filled = True
        SetStatusInfo("Disponibilités du dépôt " & _entrepots.Values(0) & " affichées")
    End Sub
#End Region

#Region "Commande"
    ''' <summary>
    ''' Prépare la commande du magasin sélectionné : options de frmTotoPrepareCommande, puis pour
    ''' chaque article dont le stock est inférieur au seuil, la quantité vendue arrondie au colisage
    ''' (bornée au stock du dépôt pour un bon interne) dans la colonne Commande, modifiable.
    ''' </summary>
    Private Sub PreparationCommande()
        ' This collects the distinct supplier ids (column 56) of the visible detail rows, so the
        ' dialog knows whether a single supplier order is possible.
        Dim fourns As New List(Of Integer)
        For i As Integer = firstDataRow To lastDataRow
            Dim r As Row = fgResult.Rows(i)
            If Not r.IsNode AndAlso r.Visible AndAlso Not fourns.Contains(CInt(r(56))) Then fourns.Add(CInt(r(56)))
        Next
        Using frm As New frmTotoPrepareCommande
            frm.HasOneFourn = (fourns.Count = 1)
            frm.HasDepotsInSearch = _has_stock_entrepot_filled AndAlso _entrepots.Count > 0
            frm.Depots = _entrepots
            ' Returning here leaves _optPrepareCommande and the grid unchanged.
            If frm.ShowDialog() <> DialogResult.OK Then Return
            If Not frm.IsBonFourn AndAlso Not frm.IsBonInterne Then
                SyvozaMessage.Show("Aucun type de bon n'est possible pour cette recherche", "Préparation de commande")
                Return
            End If
            With _optPrepareCommande
                .SeuilStock = frm.SeuilStock
                .SendMailFourn = frm.SendMailFourn
                .SendMailMag = frm.SendMailMag
                ' -1 : bon fournisseur, au fournisseur des articles.
                .IdDepotCommande = If(frm.IsBonInterne, frm.SelectedIdDepot, -1)
                ' Warehouse column indexes follow the sorted order of _entrepots. For example,
                ' with warehouse ids 5 and 9 and warehouse 9 chosen, IndexOfKey returns 1, so the
                ' column is 28.
                .ColonneDepotCommande = If(frm.IsBonInterne, 27 + _entrepots.IndexOfKey(.IdDepotCommande), -1)
            End With
        End Using
        ' The threshold test below reads the stock in column 25. That column is filled first when
        ' the Stocks group is not shown.
        If Not _colGroupValues(ColMenu.Stocks) Then AppendStockCols()
        For i As Integer = firstDataRow To lastDataRow
            Dim r As Row = fgResult.Rows(i)
            If r.IsNode OrElse Not r.Visible Then Continue For
            Dim qtt As Decimal = 0
            ' Worked example: threshold 5, stock 2 and 7 sold with a packing quantity of 3 give
            ' Ceiling(7 / 3) × 3 = 9. If the warehouse column holds 4, the result is Min(9, 4) =
            ' 4. A negative availability caps the quantity at 0.
            If CDec(r(25)) < _optPrepareCommande.SeuilStock AndAlso CDec(r(24)) > 0 Then
                Dim colis As Decimal = If(CDec(r(57)) > 0, CDec(r(57)), 1D)
                qtt = Math.Ceiling(CDec(r(24)) / colis) * colis
                If _optPrepareCommande.ColonneDepotCommande >= 0 Then
                    qtt = Math.Min(qtt, Math.Max(0D, CDec(r(_optPrepareCommande.ColonneDepotCommande))))
                End If
            End If
            ' A quantity of 0 leaves the Commande cell empty. ValidationCommande reads an empty
            ' cell as 0 and skips that row.
            r(26) = If(qtt > 0, CObj(qtt), Nothing)
        Next
        fgResult.Cols(25).Visible = True
        fgResult.Cols(26).Visible = True
        ' The last-order and last-delivery columns are shown only when the current view provides
        ' them.
        For c As Integer = 37 To 40
            fgResult.Cols(c).Visible = _viewsWithDerniereCommande.Contains(_currentDv.TableViewName)
        Next
        ComputeTotal()
        SetStatusInfo("Commande préparée : quantités modifiables dans la colonne Commande")
        ' The validate button appears only after a preparation, and ValidationCommande hides it
        ' again once the order is saved.
        btValidCommande.Visible = True
    End Sub

    ''' <summary>
    ''' Valide la commande préparée : une Commande du magasin sélectionné au fournisseur des articles
    ''' ou au dépôt choisi (son BL à préparer : le reste à livrer, que ses disponibilités déduisent),
    ''' une LigneCom par quantité Commande positive ; puis valide les BR du magasin de ce fournisseur
    ''' jusqu'à la date des statistiques (ValideBRMagasin) et envoie les mails.
    ''' </summary>
    Private Sub ValidationCommande()
        ' These columns are looked up by caption because grouping can change the order of the
        ' first columns.
        Dim cArt As Integer = fgResult.Cols("Numéro").Index
        Dim cEAN As Integer = fgResult.Cols("Code EAN").Index
        Dim cMod As Integer = fgResult.Cols("Modèle").Index
        Dim qtts As New Dictionary(Of Long, Decimal)
        Dim corps As New StringBuilder
        ' The order goes to the first selected store. Its date is the current time.
        Dim com As New Commande With {.idFourn = _optPrepareCommande.IdDepotCommande, .idMag = gMagSelector.SelectedElemListOfInt(0), .dateCom = Now}
        For i As Integer = firstDataRow To lastDataRow
            Dim r As Row = fgResult.Rows(i)
            If r.IsNode OrElse Not r.Visible OrElse CDec(r(26)) <= 0 Then Continue For
            ' The Commande cell holds the user's edited quantity. Rows are keyed by article
            ' number, so two rows with the same number keep only the last quantity.
            qtts(CLng(r(cArt))) = CDec(r(26))
            ' For a supplier order, idFourn is taken from the first row that has a quantity. Rows
            ' of other suppliers then go into the same order.
            If com.idFourn = -1 Then com.idFourn = CInt(r(56))
            ' The fields are joined with " ; " in the same order as the header line that
            ' EnvoiMailCommande writes: EAN, model, colour (8), size (9) and quantity (26).
            corps.AppendLine(String.Join(" ; ", r(cEAN), r(cMod), r(8), r(9), r(26)))
        Next
        ' Nothing is written to the database when no row has a positive quantity.
        If qtts.Count = 0 Then
            SyvozaMessage.Show("Aucune quantité à commander", "Validation de commande")
            Return
        End If
        Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
            Dim ids = qtts.Keys.ToList
            ' This is the last purchase price of each article. An article missing from this lookup
            ' gets a purchase price of 0.
            Dim pa = (From a In dc.Articles Where ids.Contains(a.id) Select a.id, a.dernierPA).ToDictionary(Function(x) x.id, Function(x) x.dernierPA)
            ' Stock rows are loaded for both the ordering store and the sender. The store's row
            ' gives the sale price, and the sender's row gives its average purchase price.
            Dim stk = (From s In dc.StockMags Where (s.idMag = com.idMag OrElse s.idMag = com.idFourn) AndAlso ids.Contains(s.idArt)
                       Select s.idMag, s.idArt, s.prixVente, s.prixAchatMoy).ToList
            For Each kv In qtts
                Dim idArt As Long = kv.Key
                Dim mag = stk.FirstOrDefault(Function(s) s.idMag = com.idMag AndAlso s.idArt = idArt)
                ' Prix d'achat de l'expéditeur : celui du dépôt d'un bon interne.
                Dim expe = stk.FirstOrDefault(Function(s) s.idMag = com.idFourn AndAlso s.idArt = idArt)
                ' quantiteRest starts equal to the ordered quantity. This outstanding amount is
                ' what AjoutDisposEntrepot and AppendStockComCols add up.
                com.LigneComs.Add(New LigneCom With {.idArt = idArt, .quantiteCom = kv.Value, .quantiteRest = kv.Value,
                                                     .prixAchat = If(pa.ContainsKey(idArt), pa(idArt), 0D),
                                                     .prixVente = If(mag Is Nothing, 0D, mag.prixVente),
                                                     .prixAchatExpediteur = If(expe Is Nothing, CType(Nothing, Decimal?), expe.prixAchatMoy)})
            Next
            dc.Commandes.InsertOnSubmit(com)
            ' After SubmitChanges, com.id holds the new order id. It is passed to the stored
            ' procedure and shown in the message.
            dc.SubmitChanges()
        End Using
        Dim nbBR As Integer
        Using pe As New cProcExec("ValideBRMagasin")
            pe.AddParam("idMag", com.idMag)
            pe.AddParam("idFourn", com.idFourn)
            ' The end of the sales date range is used as the cut-off date.
            pe.AddParam("dateFin", ucDateVSel.EndDate)
            pe.AddParam("idCom", com.id)
            pe.Exec()
            ' The procedure's return value is shown to the user as the number of received order
            ' lines.
            nbBR = pe.ReturnValue
        End Using
        btValidCommande.Visible = False
        ' Mail is sent only after the order is saved. A mail failure is reported inside
        ' EnvoiMailCommande and does not undo the saved order.
        If _optPrepareCommande.SendMailFourn OrElse _optPrepareCommande.SendMailMag Then EnvoiMailCommande(com, corps.ToString)
        SyvozaMessage.Show("Commande n° " & com.id & " enregistrée : " & qtts.Count & " article(s)", nbBR & " ligne(s) de commande reçue(s)", "Validation de commande")
    End Sub

    ''' <summary>
    ''' Envoie la commande au fournisseur (ou dépôt) et au magasin demandés, à l'adresse de leur
    ''' fiche, de la part du magasin, par le serveur SMTP de l'option ServeurSMTP de dbo.globalOpt
    ''' (hôte ou hôte:port, commun aux postes).
    ''' </summary>
    Private Sub EnvoiMailCommande(ByVal com As Commande, ByVal corps As String)
        Dim dests As New List(Of Integer)
        ' With both options checked, the mail goes to two recipients: the supplier or warehouse
        ' first, then the store.
        If _optPrepareCommande.SendMailFourn Then dests.Add(com.idFourn)
        If _optPrepareCommande.SendMailMag Then dests.Add(com.idMag)
        Try
            Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
                ' ":25" is appended before splitting, so a value without a port uses port 25. A
                ' value such as "host:587" becomes "host:587:25", and elements 0 and 1 give host
                ' and port 587.
                Dim serveur = (dc.ExecuteQuery(Of String)("SELECT valeur FROM dbo.globalOpt WHERE cle = {0}", "ServeurSMTP").FirstOrDefault & ":25").Split(":"c)
                ' The sender address is the email on the store's own FournMag record. Single
                ' throws unless exactly one record matches, and the Catch below reports that
                ' error.
                Dim expediteur = (From f In dc.FournMags Where f.id = com.idMag Select f.email).Single
                Dim fiches = (From f In dc.FournMags Where dests.Contains(f.id) Select f.raison_sociale, f.email).ToList
                Dim smtp As New Net.Mail.SmtpClient(serveur(0), CInt(serveur(1)))
                For Each f In fiches
                    ' A recipient without an address stops the loop. Messages already sent to
                    ' earlier recipients are not recalled.
                    If String.IsNullOrEmpty(f.email) Then Throw New InvalidOperationException("pas d'adresse mail pour " & f.raison_sociale)
                    Using msg As New Net.Mail.MailMessage(expediteur, f.email)
                        msg.Subject = "Commande n° " & com.id & " du " & com.dateCom.ToShortDateString
                        msg.Body = "EAN ; Modèle ; Couleur ; Taille ; Quantité" & vbCrLf & corps
                        smtp.Send(msg)
                    End Using
                Next
            End Using
        Catch ex As Exception
            SyvozaMessage.Show("La commande est enregistrée, mais son envoi par mail a échoué :", ex.Message, "Validation de commande")
        End Try
    End Sub
#End Region

#Region "Export CSV"
    ''' <summary>
    ''' Export détail magasins : une ligne par article du résultat non cumulé, avec ses quantités
    ''' achetées ou vendues sur la période dans chacun des magasins sélectionnés.
    ''' </summary>
    Private Sub ExportArt()
        ' The Numéro column is visible only when totals are not cumulated, so this check rejects
        ' cumulated results and empty results.
        If Not fgResult.Cols("Numéro").IsVisible OrElse dataRows = 0 Then
            SyvozaMessage.Show("Cette fonction n'est accessible que depuis le résultat d'une recherche non cumulée", "Export détail magasins")
            Exit Sub
        End If
        ' The per-store quantities below are read from StatAchats or StatVentes without any vendor
        ' or GC-only filter, so those modes are refused.
        If _idVendeur <> -1 Or UcGCFilterTypeVente.IsTypeGC Then
            SyvozaMessage.Show("Cette fonction n'est pas accessible avec un filtrage vendeur ou en mode GC", "Export détail magasins")
            Exit Sub
        End If
        Dim sFileName As String = cTools.GetSaveFileName("Fichier csv (*.csv)|*.csv", "Nom du fichier d'export")
        ' A cancelled file dialog gives Nothing and ends the method before any work is done.
        If sFileName Is Nothing Then Exit Sub
        Dim achat As Boolean = (_typeStat = TypeStatEnum.Achats)
        ' Colonnes exportées, prises par leur nom (le regroupement déplace les premières), sous les
        ' titres de l'export de frmStatRecherche.
        Dim noms As New List(Of String) From {"Numéro", "Code EAN", "Fournisseur", "Modèle", "Catégorie", "Sous catégorie", "Couleur", "Taille", "Observation", "Critères", "Stock"}
        Dim titres As New List(Of String) From {"Code Syvoza", "EAN", "Fournisseur", "Modèle", "Categ", "Sous categ", "Couleur", "Taille", "Observation", "Critère", "Stocks"}
        ' The same caption is removed from both lists so that column names and titles stay aligned
        ' when the supplier column is hidden.
        If Not ColList(7).Visible Then noms.Remove("Fournisseur") : titres.Remove("Fournisseur")
        ' Three fixed columns follow the named ones: 12 Prix Achat HT, 47 Achats HT and 22 Qte
        ' Achat for purchases, or 14 PV Moyen, 19 C.A. TTC and 24 Qte Vente otherwise.
        Dim cols = noms.Select(Function(n) fgResult.Cols(n).Index).Concat(If(achat, {12, 47, 22}, {14, 19, 24})).ToList
        Dim cObs As Integer = fgResult.Cols("Observation").Index

        Dim sOut As New StringBuilder
        Dim cs As New cStringSeparator(";")
        For Each t In titres
            cs.AddElement(t)
        Next
        For Each t In If(achat, {"P.A.M.", "P.A.T.", "Qtt A."}, {"P.V.M.", "P.V.T.", "Qtt V."})
            cs.AddElement(t)
        Next
        Dim oMags As C1.Data.C1DataView = gMagSelector.SelectedElemList
        ' Each selected store adds one header, its initials, after the fixed columns.
        For i As Integer = 0 To oMags.Count - 1
            cs.AddElement(oMags(i)("initiales"))
        Next
        cs.AddElement("Référence")
        sOut.AppendLine(cs.Build)

        frmS.DisplayImage = frmStatus.StatusImageEnum.Logo
        frmS.AllowCancel = True
        frmS.ShowProgress = True
        frmS.AllowClose = False
        frmS.Show("Export en cours ...")
        _SearchCancel = False
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim oIdList As List(Of Integer) = gMagSelector.SelectedElemListOfInt
            Dim oResults As List(Of ArtResult)
            Using oDC As New dcStatsDataContext(gDBConfigMgr.cxString)
                ' Les achats sur la période d'achat pour les statistiques fondées sur les achats,
                ' les ventes sur la période de vente sinon (hors GC : ventes avec vendeur).
                If _typeStat = TypeStatEnum.Achats Or _typeStat = TypeStatEnum.AchatVente Then
                    oResults = (From s In oDC.StatAchats
                                Where oIdList.Contains(s.idMag) And s.date >= ucDateASel.StartDate And s.date < ucDateASel.EndDate.AddDays(1)
                                Group By s.idArt, s.idMag Into tot = Sum(s.quantite)
                                Select New ArtResult With {.idArt = idArt, .idMag = idMag, .quantite = tot}).ToList
                Else
                    ' In this mode only sales that have a vendor are counted.
                    Dim horsGC As Boolean = (UcGCFilterTypeVente.SelectedMode = GCFilterMode.GcDescludGc)
                    oResults = (From s In oDC.StatVentes
                                Where oIdList.Contains(s.idMag) And s.date >= ucDateVSel.StartDate And s.date < ucDateVSel.EndDate.AddDays(1) And
                                      (Not horsGC OrElse s.idVendeur IsNot Nothing)
                                Group By s.idArt, s.idMag Into tot = Sum(s.quantite)
                                Select New ArtResult With {.idArt = idArt, .idMag = idMag, .quantite = tot}).ToList
                End If
            End Using
            ' cols(0) is the Numéro column, which holds the article id used to match the query
            ' results.
            Dim cArt As Integer = cols(0), cRef As Integer = fgResult.Cols("Référence").Index
            For i As Integer = firstDataRow To lastDataRow
                ' Progress is a percentage of the last data row index.
                frmS.Progress = i / lastDataRow * 100
                Application.DoEvents()
                ' Subtotal rows and rows whose article id is not positive are left out of the
                ' file.
                If Not fgResult.Rows(i).IsNode AndAlso CLng(fgResult(i, cArt)) > 0 Then
                    Dim idArt As Long = CLng(fgResult(i, cArt))
                    Dim sSep As New cStringSeparator(";")
                    For Each c In cols
                        ' Observation is wrapped in quotes because it may contain the separator.
                        ' Empty cells are written as "".
                        sSep.AddElement(If(c = cObs, """" & CStr(fgResult(i, c)) & """", If(fgResult(i, c), "")))
                    Next
                    For Each idMag In oIdList
                        ' A store with no movement for the article writes 0, so every line has one
                        ' value per selected store.
                        Dim res = oResults.FirstOrDefault(Function(x) x.idArt = idArt AndAlso x.idMag = idMag)
                        sSep.AddElement(If(res Is Nothing, 0D, res.quantite))
                    Next
                    sSep.AddElement("""" & CStr(fgResult(i, cRef)) & """")
                    sOut.AppendLine(sSep.Build)
                End If
                ' Exiting here skips the file write. The Finally block still hides the status
                ' window and restores the cursor.
                If _SearchCancel Then Exit Sub
            Next
            ' An existing file is overwritten, and the text is written with the system's default
            ' ANSI encoding.
            My.Computer.FileSystem.WriteAllText(sFileName, sOut.ToString, False, Encoding.Default)
            DirectCast(frmS, Control).Hide()
            SyvozaMessage.Show("Fin de la procédure. Le fichier créé se trouve à l'emplacement suivant:", sFileName, "Export détail magasins")
        Catch ex As Exception
            ' Any error during the query, loop or write is wrapped in a SyvozaException and thrown
            ' again.
            Throw New cTools.SyvozaException("Erreur d'export catalogue", ex)
        Finally
            DirectCast(frmS, Control).Hide()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Impression du détail"
    Protected Overrides Function DisplayPrintOptionDialog() As Boolean
        ' When the details are not being printed, no options are needed and normal printing goes
        ' ahead.
        If Not printingDetail Then Return True
        Using frm As New frmPrintStatDetOpt
            If frm.ShowDialog(_typeStat, True, _printDetailOpt) = DialogResult.OK Then
                ' Only the orientation is copied to printOptions. The other choices stay in
                ' _printDetailOpt and are read by PrintDetails.
                printOptions.orientation = _printDetailOpt.printOrientation
                Return True
            End If
        End Using
        ' Sans options, pas d'impression du détail.
        printingDetail = False
        Return False
    End Function

    ''' <summary>
    ''' Une grille couleur x taille (ucCTLStat) par modèle du résultat : stock, achats et ventes du
    ''' modèle (vues Zoom*, filtrées dans DSZoomStat_BeforeFill par _currentZoomDv et _idModPrint).
    ''' </summary>
    Protected Overrides Sub PrintDetails(ByVal status As Object)
        Dim sts As IProgressCallback = CType(status, IProgressCallback)
        Dim withStock As Boolean
        printOptions.docTitle = "Impression des statistiques détaillées"
        printOptions.singleCTL = False
        ' Stores are expanded in the grid only when not in compare mode. In compare mode,
        ' expandMag is passed to SetCompareMode instead.
        printOptions.expandCTL = Not _printDetailOpt.compare AndAlso _printDetailOpt.expandMag
        Try
            ' The progress range covers the data rows, and StepTo moves it to each row index.
            sts.Begin(firstDataRow, lastDataRow)
            cp.NewLine(2)
            cp.AddText(If(_typeStat = TypeStatEnum.Ventes OrElse _typeStat = TypeStatEnum.VenteAchat,
                          "Détail des modèles pour les couleurs vendues.", "Détail des modèles pour les couleurs achetées."),
                       CGridPrinter.PrintStyleEnum.Heading2, True)
            cp.NewLine()
            For i As Integer = firstDataRow To lastDataRow
                If sts.IsAborting Then Exit Sub
                sts.SetText("Impression modèle: " & CStr(fgResult(i, fgResult.Cols("Modèle").Index)))
                sts.StepTo(i)
                ' Subtotal rows still update the status text above, but they print no grid.
                If fgResult.Rows(i).IsNode Then Continue For
                ' _idModPrint must be set before the Fill calls, because the zoom views are
                ' filtered on this model id. The header handler also reads it.
                _idModPrint = CInt(fgResult(i, 54))
                DSZoomStat.Clear()
                ' Stock is loaded only when the Stock column is shown in the result grid.
                If fgResult.Cols(25).Visible Then
                    _currentZoomDv = dvZoomStock
                    DSZoomStat.Fill(New String() {_currentZoomDv.TableViewName})
                End If
                If _typeStat <> TypeStatEnum.Ventes Then
                    _currentZoomDv = dvZoomStatA
                    ucDateASel.Store()
                    DSZoomStat.Fill(New String() {_currentZoomDv.TableViewName})
                End If
                If _typeStat <> TypeStatEnum.Achats Then
                    ' The fills run in the order stock, purchases, sales, so _currentZoomDv ends
                    ' as the sales view when sales are included. For purchase statistics it ends
                    ' as dvZoomStatA.
                    _currentZoomDv = If(_idVendeur <> -1, dvZoomStatVVendeur, dvZoomStatV)
                    ucDateVSel.Store()
                    DSZoomStat.Fill(New String() {_currentZoomDv.TableViewName})
                End If
                ' A new ucCTLStat is created for each model, and its handlers are attached to that
                ' new instance.
                ucStat = New ucCTLStat
                ucStat.SetPrintMode(printOptions)
                ucStat.SetDVData(dvZoomStock, dvZoomStatA, _currentZoomDv)
                ucStat.SetData(_typeStat, _idModPrint, True)
                ucStat.RefreshControlModel(withStock, False)
                If _printDetailOpt.compare Then ucStat.SetCompareMode(_printDetailOpt.expandMag)
                ucStat.PrintControl(cp)
            Next
        Finally
            ' sts.End runs even when printing is aborted or an error is thrown.
            sts.End()
        End Try
    End Sub

    ''' <summary>
    ''' The header printed for each grid is the one for the model whose id PrintDetails set last.
    ''' </summary>
    Private Sub ucStat_PrintingCTLHeader(ByVal sender As Object, ByVal e As PrintCTLHeaderEventArgs) Handles ucStat.PrintingCTLHeader
        ' L'en-tête est celui du modèle en cours d'impression (PrintDetails).
        ucStat.PrintModeleHeader(_idModPrint)
    End Sub
#End Region

End Class
