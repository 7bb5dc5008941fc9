' Sets up and shows a search dialog for article statistics on purchases, sales or a comparison of
' the two, and decides which filter controls and grid columns are visible. The constructor fixes
' the column layout from _myColList and swaps in a product filter. ShowDialog records the
' statistic type, adapts the controls to it and resets every column group to hidden before opening
' the base dialog. InitializeDialog binds the grouping choices. PrepareGrid applies type-dependent
' visibility and averages, then hands off to DisplayNoCumulCols and PrepareGrid2. Grid columns are
' addressed by their position in _myColList, so the list order and every numeric column index must
' change together.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slTools
Imports Syvoza.slStVt

Partial Public Class frmStatRechercheCopyToto
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region "Variables du module"

    Private _printCompare As Boolean = False
    Private _printDetailOpt As New PrintStatOpt

    Private _idVendeur As Integer = -1
    Private _idClient As Integer = -1
    Private _lstClient As New Dictionary(Of Integer, String)

    Private ReadOnly _hashModCrit As New Dictionary(Of Integer, String)

    Private _pvtDivers As Double = 0
    Private _patDivers As Double = 0

    Private _catlist As New List(Of Integer)

    Private _fournList As New List(Of Integer)
    ''' <summary>
    ''' PrepareGrid2 uses its Count to decide how many of the ten Stock Mag columns may appear.
    ''' </summary>
    Private _entrepots As New SortedList(Of Integer, String)

    ''' <summary>
    ''' The position of each descriptor is the grid column index used by every numeric Cols.Item
    ''' call and by modelCol, so inserting or removing an entry shifts all later indexes. For
    ''' example, index 24 is Qte Vente and index 54 is idMod. The caption "Dernière qtt" appears
    ''' twice (38 and 40), so columns must be found by index, not by caption.
    ''' </summary>
    Private ReadOnly _myColList As New List(Of cGridColDesc) From {
            New cGridColDesc("Numéro", cGridColDesc.gridColType.Numero),
            New cGridColDesc("Code EAN",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Modèle",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Observation", cGridColDesc.gridColType.T, 1),
            New cGridColDesc("Référence", cGridColDesc.gridColType.T, 1),
            New cGridColDesc("Sous catégorie",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Catégorie",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Fournisseur",
                             cGridColDesc.gridColType.T, 1),
            New cGridColDesc("Couleur",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Taille",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Longueur",
                             cGridColDesc.gridColType.T),
            New cGridColDesc("Critères",
                             cGridColDesc.gridColType.T, 1),
            New cGridColDesc("Prix Achat HT",
                             cGridColDesc.gridColType.S, 1),
            New cGridColDesc("Prix Vente TTC",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("PV Moyen",
                             cGridColDesc.gridColType.S, 1),
            New cGridColDesc("Marge",
                             cGridColDesc.gridColType.Pourcent, 1),
            New cGridColDesc("Remise",
                             cGridColDesc.gridColType.P, 1),
            New cGridColDesc("Coef",
                             cGridColDesc.gridColType.Pourcent, 3),
            New cGridColDesc("C.A. HT",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("C.A. TTC",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("Dernier achat", cGridColDesc.gridColType.D, 1),
            New cGridColDesc("Dern. Qte",
                             cGridColDesc.gridColType.Q, 1),
            New cGridColDesc("Qte Achat", cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Qte Rétro",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Qte Vente", cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Commande", cGridColDesc.gridColType.Q, 7),
            New cGridColDesc("Stock Mag1",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag2",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag3",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag4",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag5",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag6",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag7",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag8",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag9",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Stock Mag10",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Dernière com", cGridColDesc.gridColType.D, 1),
            New cGridColDesc("Dernière qtt",
                             cGridColDesc.gridColType.Q, 1),
            New cGridColDesc("Dernière livr", cGridColDesc.gridColType.D, 1),
            New cGridColDesc("Dernière qtt",
                             cGridColDesc.gridColType.Q, 1),
            New cGridColDesc("Sem.",
                             GetType(Double), "#,#0.0", 1),
            New cGridColDesc("1ere vente", cGridColDesc.gridColType.D, 1),
            New cGridColDesc("Dernière vente",
                             cGridColDesc.gridColType.D, 1),
            New cGridColDesc("Marge Reel HT",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("Valeur Stock",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("Qtt com.",
                             cGridColDesc.gridColType.Q, 3),
            New cGridColDesc("Achats HT",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("Ratio V/A",
                             cGridColDesc.gridColType.P, 1),
            New cGridColDesc("1er achat", cGridColDesc.gridColType.D, 1),
            New cGridColDesc("dernier PA", cGridColDesc.gridColType.S),
            New cGridColDesc("Remise Montant",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("PV Total",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("PA Total",
                             cGridColDesc.gridColType.S, 3),
            New cGridColDesc("idMod",
                             cGridColDesc.gridColType.I, 1),
            New cGridColDesc("idCat",
                             cGridColDesc.gridColType.I, 1),
            New cGridColDesc("idFourn",
                             cGridColDesc.gridColType.I, 1),
            New cGridColDesc("colisage",
                             cGridColDesc.gridColType.I, 1)}

    ''' <summary>
    ''' The IDs are the values cbGroupement returns through ValueMember.
    ''' </summary>
    Private listGroup As ListItem() = {New ListItem("Aucun", 0),
                                       New ListItem("Fournisseurs", 1),
                                       New ListItem("Fournisseurs / Catégories", 2),
                                       New ListItem("Catégories", 3),
                                       New ListItem("Catégories/Fournisseurs", 4)}
    ''' <summary>
    ''' Keeps the same IDs, 0 and 3, as in listGroup, so a selected grouping means the same thing
    ''' whichever list is bound.
    ''' </summary>
    Private listGroupHideFourn As ListItem() = {New ListItem("Aucun", 0),
                                                New ListItem("Catégories", 3)}

    Private _optPrepareCommande As New OptionsPreparationCommande

#End Region

#Region "Contrôles"

#End Region

    ''' <summary>
    ''' Builds the dialog with the shared column layout and a product filter chosen by the
    ''' workstation setting.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If Not DesignMode Then
            ' The designer filter is taken off szDialog, wrapped into the quick or full filter
            ' type built from it, and added back, so the new instance replaces the old one in the
            ' layout.
            szDialog.Controls.Remove(UcProdFilter1)
            If MyPoste.LoadSimpleProductFilter Then
                UcProdFilter1 = New ucProdFilterQuick(UcProdFilter1)
            Else
                UcProdFilter1 = New ucProdFilter(UcProdFilter1)
            End If
            szDialog.Controls.Add(UcProdFilter1)
        End If
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = _myColList
        fixedRows = 1
        ' These indexes point into _myColList: 7 is Fournisseur, 2 is Modèle and 54 is idMod.
        firstSortCol = 7
        lastSortCol = 2
        modelCol = 54
        fgAllowEdit = True
        supportPrintingDetail = True
        RequiredAccess = UserAccess.Statistiques
        _viewsWithDerniereCommande = New List(Of String) From {dvRechStatVArtUnMagToto.TableViewName, dvRechStatVArtHorsGCUnMagToto.TableViewName}
    End Sub

#Region "Logique d'affichage"

    ''' <summary>
    ''' Must be the entry point: it sets _typeStat and fills _colGroupValues, and PrepareGrid and
    ''' PrepareGrid2 both read these later.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal typeStat As TypeStatEnum) As DialogResult
        _typeStat = typeStat
        ' Client controls and the unsold-article checkboxes start hidden for every type; only the
        ' Ventes case turns the checkboxes back on.
        btClient.Visible = False
        lblClients.Visible = False
        chkArticlesNonVendus.Visible = False
        chkArticlesNonVendusAvecStocks.Visible = False
        Select Case typeStat

            ' Purchase statistics hide the sales date selector, the sale-type filter and the
            ' options group, and reject zero barcodes.
            Case TypeStatEnum.Achats
                Text = My.Resources.Txt_Statistiques_achats
                ucDateVSel.Visible = False

                SetIcon(My.Resources.StatA_16)
                UcProdFilter1.AllowZeroBarCode = False
                UcGCFilterTypeVente.Visible = False
                Me.lblGCFilter.Visible = False
                Me.gbOptions.Visible = False
            ' Sales statistics hide the purchase date selector and the retro-exclusion box, accept
            ' zero barcodes and offer the unsold-article options.
            Case TypeStatEnum.Ventes
                Text = My.Resources.Txt_Statistiques_ventes
                ucDateASel.Visible = False
                SetIcon(My.Resources.StatV_16)

                UcProdFilter1.AllowZeroBarCode = True

                chkArticlesNonVendus.Visible = True
                chkArticlesNonVendusAvecStocks.Visible = True
                chkStatAExcludeRetro.Visible = False
            ' The two comparison types keep both date selectors and bold the one that serves as
            ' the base: purchases here, sales for VenteAchat.
            Case TypeStatEnum.AchatVente
                Text = My.Resources.Txt_Comparatif_achat_vente_sur_la_base_des_achats
                Me.ucDateASel.TitleBold = True
                SetIcon(My.Resources.StatAV_16)
                UcProdFilter1.AllowZeroBarCode = False
            Case TypeStatEnum.VenteAchat
                Text = My.Resources.Txt_Comparatif_achat_vente_sur_la_base_des_ventes
                Me.ucDateVSel.TitleBold = True
                SetIcon(My.Resources.statVA_16)
                UcProdFilter1.AllowZeroBarCode = True
        End Select
        ' Without this right, the sale-type filter stays hidden whatever the type set above.
        If Not Utils.CanUsePR() Then
            UcGCFilterTypeVente.Visible = False
            Me.lblGCFilter.Visible = False
        End If
        UpdateVendeurVisibility()

        ' Rebuilt on each call with every ColMenu value set to False, so each column group starts
        ' hidden. The dictionary indexer in PrepareGrid2 throws if a ColMenu key is missing.
        _colGroupValues = New Dictionary(Of ColMenu, Boolean)
        For Each o As ColMenu In [Enum].GetValues(GetType(ColMenu))
            _colGroupValues.Add(o, False)
        Next
        ' Order preparation is offered only for plain sales statistics; the validation and depot
        ' buttons always start hidden.
        btPrepareCommande.Visible = (typeStat = TypeStatEnum.Ventes)
        btValidCommande.Visible = False
        btDisposDepot.Visible = False
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Binds the grouping combo to ListItem arrays through their Value and ID properties.
    ''' </summary>
    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        UcProdFilter1.Init(False)

        cbGroupement.DisplayMember = "Value"
        cbGroupement.ValueMember = "ID"

        ' When suppliers may not be shown, only "Aucun" and "Catégories" remain, so no grouping by
        ' supplier can be chosen.
        If Utils.CanShowFourn() Then
            cbGroupement.DataSource = listGroup
        Else
            cbGroupement.DataSource = listGroupHideFourn
        End If
        ' Subtotal rows are drawn above the rows they sum.
        fgResult.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.AboveData
    End Sub

    ''' <summary>
    ''' Applies visibility that depends on the statistic type and user rights, then lets the group
    ''' and no-cumul settings decide the rest.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        fgResult.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveDown
        ' Descriptor 7 is Fournisseur.
        ColList(7).Visible = Utils.CanShowFourn()


        ' Covers Ventes and both comparison types: shows Qte Vente (24), PV Moyen (14) and C.A.
        ' TTC (19). Prix Achat HT (12) and Achats HT (47) are shown only with the purchase-price
        ' right.
        If _typeStat <> TypeStatEnum.Achats Then
            fgResult.Cols.Item(24).Visible = True
            fgResult.Cols.Item(14).Visible = True
            fgResult.Cols.Item(19).Visible = True
            fgResult.Cols.Item(12).Visible = Utils.CanViewPA()
            fgResult.Cols.Item(47).Visible = Utils.CanViewPA()
        End If

        ' Covers Achats and both comparison types, so for AchatVente and VenteAchat both blocks
        ' run and set columns 12 and 47 to the same value.
        If _typeStat <> TypeStatEnum.Ventes Then
            fgResult.Cols.Item(22).Visible = True
            fgResult.Cols.Item(12).Visible = Utils.CanViewPA()
            fgResult.Cols.Item(47).Visible = Utils.CanViewPA()

            ' Pairs Marge (15) with PV Total (52) and Achats HT (47).
            AddAverageCol(15, 52, 47)

        End If


        ' Runs for every type: PV Moyen (14) with C.A. TTC (19) and Qte Vente (24), then Prix
        ' Achat HT (12) with Achats HT (47) and Qte Achat (22).
        AddAverageCol(14, 19, 24)

        AddAverageCol(12, 47, 22)

        ' Ratio V/A (48) exists only when both quantities exist: it is paired with Qte Vente (24)
        ' and Qte Achat (22).
        If _typeStat = TypeStatEnum.AchatVente OrElse _typeStat = TypeStatEnum.VenteAchat Then
            fgResult.Cols.Item(48).Visible = Utils.CanViewPA()
            AddAverageCol(48, 24, 22)
        End If

        ' PrepareGrid2 runs last, so its group-based choices win over anything set earlier in this
        ' method for the same columns.
        DisplayNoCumulCols()
        PrepareGrid2()
        ' Column widths are kept when cmd_keep_col_width is pressed; otherwise they are refitted
        ' to the content.
        If Not cmd_keep_col_width.Pressed Then fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Shows or hides each optional column from the menu toggles in _colGroupValues, crossed with
    ''' the statistic type and the purchase-price right. It needs ShowDialog to have filled the
    ''' dictionary first.
    ''' </summary>
    Private Sub PrepareGrid2()

        If _typeStat <> TypeStatEnum.Achats Then
            ' Sales-side toggles: Coef (17), 1ere vente (42), Dernière vente (43), Sem. (41, only
            ' with Stocks also on), C.A. HT (18), Marge Reel HT (44) and Remise (16).
            fgResult.Cols.Item(17).Visible = Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.Marge)
            fgResult.Cols.Item(42).Visible = _colGroupValues(ColMenu.PremierAchatVente)
            fgResult.Cols.Item(43).Visible = _colGroupValues(ColMenu.DernierAchatVenteStock)
            fgResult.Cols.Item(41).Visible = _colGroupValues(ColMenu.SemainesStock) AndAlso _colGroupValues(ColMenu.Stocks)
            fgResult.Cols.Item(18).Visible = Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.CA)
            fgResult.Cols.Item(44).Visible = Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.CA)
            fgResult.Cols.Item(16).Visible = _colGroupValues(ColMenu.Remise)
        End If
        If _typeStat <> TypeStatEnum.Ventes Then
            ' Purchase-side toggles: Marge (15), 1er achat (49), and Dernier achat with its
            ' quantity (20, 21).
            fgResult.Cols.Item(15).Visible = Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.Marge)
            fgResult.Cols.Item(49).Visible = _colGroupValues(ColMenu.PremierAchatVente)
            fgResult.Cols.Item(20).Visible = _colGroupValues(ColMenu.DernierAchatVenteStock)
            fgResult.Cols.Item(21).Visible = _colGroupValues(ColMenu.DernierAchatVenteStock)
        End If
        ' Stock (25), Valeur Stock (45, also needs the purchase-price right) and Prix Vente TTC
        ' (13) all follow the Stocks toggle.
        fgResult.Cols.Item(25).Visible = _colGroupValues(ColMenu.Stocks)
        fgResult.Cols.Item(45).Visible = Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.Stocks)
        fgResult.Cols.Item(13).Visible = _colGroupValues(ColMenu.Stocks)
        fgResult.Cols.Item(0 + 11).Visible = _colGroupValues(ColMenu.Criteres) 'colonne 11 criteres
        fgResult.Cols.Item(2 + 1).Visible = _colGroupValues(ColMenu.Observation) 'colonne 3 observation
        fgResult.Cols.Item(3 + 1).Visible = _colGroupValues(ColMenu.Reference) 'colonne 4 reference
        fgResult.Cols.Item(5 + 41).Visible = _colGroupValues(ColMenu.StockCommande) 'colonne 46 commande

        ' Couleur, Taille and Longueur make sense only per article, so they also need chkNoCumul;
        ' DisplayNoCumulCols applies the same rule.
        fgResult.Cols.Item(5 + 3).Visible = _colGroupValues(ColMenu.CoulTaille) And chkNoCumul.Checked
        fgResult.Cols.Item(5 + 4).Visible = _colGroupValues(ColMenu.CoulTaille) And chkNoCumul.Checked
        fgResult.Cols.Item(5 + 5).Visible = _colGroupValues(ColMenu.CoulTaille) And chkNoCumul.Checked

        ' Column 27 + i is Stock Mag(i+1), shown only if a depot exists at that position. With 3
        ' depots, columns 27 to 29 can show and 30 to 36 stay hidden; depots past the tenth get no
        ' column.
        For i As Integer = 0 To 9
            fgResult.Cols.Item(27 + i).Visible = _colGroupValues(ColMenu.StockDepots) And _entrepots.Count > i
        Next
        ' The order date selector appears only with the order column it feeds.
        ucDateComSel.Visible = _colGroupValues(ColMenu.StockCommande)
        If Not cmd_keep_col_width.Pressed Then fgResult.AutoSizeCols()
    End Sub


    ''' <summary>
    ''' Article-level columns (Numéro, Code EAN when the workstation shows EAN, Couleur, Taille,
    ''' Longueur) appear only when results are not cumulated.
    ''' </summary>
    Private Sub DisplayNoCumulCols()
        fgResult.Cols.Item(0).Visible = chkNoCumul.Checked
        fgResult.Cols.Item(1).Visible = chkNoCumul.Checked And MyPoste.ShowEAN
        fgResult.Cols.Item(5 + 3).Visible = chkNoCumul.Checked And _colGroupValues(ColMenu.CoulTaille)
        fgResult.Cols.Item(5 + 4).Visible = chkNoCumul.Checked And _colGroupValues(ColMenu.CoulTaille)
        fgResult.Cols.Item(5 + 5).Visible = chkNoCumul.Checked And _colGroupValues(ColMenu.CoulTaille)
    End Sub

    ''' <summary>
    ''' Sets visibility directly from the unsold-article checkbox and ignores the group toggles and
    ''' rights. Whichever of this method and PrepareGrid2 runs last decides the final state of the
    ''' shared columns.
    ''' </summary>
    Private Sub DisplayArtNonVendusCols()
        fgResult.Cols.Item(42).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(43).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(18).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(44).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(51).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(16).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(25).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(45).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(13).Visible = Not chkArticlesNonVendus.Checked
        fgResult.Cols.Item(41).Visible = Not chkArticlesNonVendus.Checked
        ' In unsold mode the Qte Vente and C.A. TTC headers read as stock quantity and total sale
        ' price. Unchecking restores the captions from _myColList.
        If chkArticlesNonVendus.Checked Then
            fgResult(0, 24) = "Qte Stock"
            fgResult(0, 19) = "PV Total"
        Else
            fgResult(0, 24) = "Qte Vente"
            fgResult(0, 19) = "C.A. TTC"
        End If
    End Sub


#End Region

End Class
