' Partial form class for a statistics search: it defines the result grid's column layout,
' column-menu keys and grouping modes, small result and order-option holders, and the event
' handlers that send user actions to methods elsewhere in the class. Column-menu toggles are
' stored as booleans in _colGroupValues and, after each change, PrepareGrid2 rebuilds the grid;
' the same values are saved and restored with the dialog options. _idVendeur and _idClient use -1
' for "no filter" and are turned into SQL-style filter conditions just before each dataset fill.
' On load, options are read first, then the menus are built, the depot list is refreshed and the
' grid is prepared, before the base class loads its own options.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports C1.Data

Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slBons
Imports Syvoza.slBons.defs
Imports Syvoza.slStVt
Imports Syvoza.slStVt.defs
Imports Syvoza.Detail.dtStat.EStats
Imports Syvoza.Detail.dtStat.EditStats
Imports Syvoza.Detail.dtStat.StockHelper

Partial Public Class frmStatRechercheCopyToto
    Inherits Syvoza.slBaseGrid.frmBaseRech

    '======================================================================

#Region "grid col def"
    ''' <summary>
    ''' Result grid column positions. Members are numbered from 0 in order, so IdArt is 0, Coul is
    ''' 8, PRemise is 16 and LastCol is 58. Inserting a member shifts every later index.
    ''' </summary>
    Private Enum ColDef
        IdArt
        EAN
        Model
        Observation
        Reference
        SCat
        Cat
        Fourn
        Coul
        Tail
        Longueur
        Criteres
        PAM
        PrixVenteStock
        PVM
        MargeA
        PRemise
        MargeV
        CAHT
        PVT
        DateDernierA
        DerniereQttRecue
        QttA
        QttARetro
        QttV
        QttS
        QttACom
        QttSDepot1
        QttSDepot2
        QttSDepot3
        QttSDepot4
        QttSDepot5
        QttSDepot6
        QttSDepot7
        QttSDepot8
        QttSDepot9
        QttSDepot10
        LastDateCom
        LastQttCom
        LastDateLivr
        LastQttLivr
        NbrSem
        DatePremiereV
        DateDerniereV
        Gain
        MontantStock
        QttComRest
        PAT
        Ratio
        DatePremierA
        dernierPA
        RemiseMontant
        PVTA
        PATV
        IdMod
        IdCat
        IdFourn
        colisage
        LastCol
    End Enum

    ''' <summary>
    ''' Values 100 and up (plus Observation and Reference) are column-menu keys passed as the tag to
    ''' ColMenuPressed. All members, including the column-index names, are enumerated when options
    ''' are saved and loaded.
    ''' </summary>
    Public Enum ColMenu
        Marge = 100
        PremierAchatVente
        DernierAchatVenteStock
        Stocks
        Criteres
        ' Observation is also read as a column index (ZoomGrid): 3, its column; Reference, 4, too.
        Observation = 3
        Reference
        SemainesStock = 107
        CA
        Remise
        StockDepots
        StockCommande
        CoulTaille
        ' Column indexes of _myColList under the names frmStatRechercheCopyToto.Results.vb uses. The menu
        ' members above keep values apart from them, so no two names share a value.
        idart = 0
        EAN = 1
        coul = 8
        tail = 9
        [long] = 10
        MargeBrute = 16
        RecalcPVTUnit = 17
        PVTTotalCalc = 19
        CAHT = 51
        PATTotalCalc = 53
        idModele = 54
        idCateg = 55
        idFourn = 56
    End Enum

    ''' <summary>
    ''' Grouping modes read from cbGroupement.SelectedValue and passed to ChangeGroupingOrder.
    ''' </summary>
    Private Enum GroupColsEnum
        none
        fourn
        fournCat
        cat
        catFourn
    End Enum

#End Region

#Region "result classes"

    Private Class StockResult
        Public id As Long
        Public qtt As Decimal
        Public pat As Decimal
        Public pvt As Decimal
        Public pvu As Decimal
        Public dernierPA As Decimal
    End Class

    Private Class StockDepotResult
        Public idMag As Integer
        Public id As Long
        Public qtt As Decimal
    End Class

    Private Class StockComResult
        Public id As Long
        Public qttRest As Decimal
    End Class

    Private Class ArtResult
        Public idArt As Long
        Public idMag As Integer
        Public quantite As Decimal
    End Class

    ''' <summary>
    ''' Settings object for order preparation: a stock threshold, the depot column and id used for
    ''' the order, and two mail-sending switches.
    ''' </summary>
    Public Class OptionsPreparationCommande
        Public Property SeuilStock As Decimal
        Public Property ColonneDepotCommande As Integer
        Public Property IdDepotCommande As Integer
        Public Property SendMailFourn As Boolean
        Public Property SendMailMag As Boolean
    End Class

#End Region

    ''' <summary>
    ''' called from C1.Win.C1FlexGrid.C1FlexGrid's 
    ''' A routine for handling the OnMouseEnterCell event. 
    ''' </summary>
    ''' <param name="row">row number</param>
    ''' <param name="col">col number</param>
    ''' <remarks></remarks>
    Protected Overrides Sub MouseEnterCell(ByVal row As Integer, ByVal col As Integer)

        'explanation for second row cols titles
        If row = 1 Then
            ' Only header row 1 gets tooltips. PRemise, CAHT and PVT share an empty case, so they
            ' set no tooltip here, like any column that has no case.
            Select Case col
                Case ColDef.PRemise, ColDef.CAHT, ColDef.PVT

                Case ColDef.NbrSem
                    tTip.SetToolTip(fgResult, "Nombre de semaines prévisionelles de stocks, basé sur les ventes de la période de vente")

                Case ColDef.DerniereQttRecue
                    tTip.SetToolTip(fgResult, "Dernière quantité reçue sur la période d'achat")
                Case ColDef.DateDernierA
                    tTip.SetToolTip(fgResult, "Date de dernier achat sur la période d'achat")
                Case ColDef.DateDerniereV
                    tTip.SetToolTip(fgResult, "Date de dernière vente sur la période de vente")
                Case ColDef.DatePremierA
                    tTip.SetToolTip(fgResult, "Date de premier achat sur la période d'achat")
                Case ColDef.DatePremiereV
                    tTip.SetToolTip(fgResult, "Date de première vente sur la période de vente")
                Case ColDef.MargeA
                    tTip.SetToolTip(fgResult, "Marge calculée sur la période d'achat")
                Case ColDef.MargeV
                    tTip.SetToolTip(fgResult, "Marge calculée sur la période de vente")
            End Select
        End If


    End Sub

    ''' <summary>
    ''' The menu tag is the ColMenu value. Its pressed state is stored, then the whole grid layout
    ''' is rebuilt.
    ''' </summary>
    Protected Overrides Sub ColMenuPressed(ByVal tag As Integer, ByVal isPressed As Boolean)
        _colGroupValues(CType(tag, ColMenu)) = isPressed
        PrepareGrid2()
    End Sub

    Protected Overrides Sub OnElemChanged()
        ' In store statistics, changing the selected element resets the salesperson filter to -1,
        ' so the next fill adds no idVendeur condition.
        If _typeStat = slCommun.defs.TypeStatEnum.Magasin Then
            _idVendeur = -1
            lblVendeur.Text = "Tous vendeurs"
            UpdateVendeurVisibility()
        End If
        MyBase.OnElemChanged()
    End Sub

#Region "Handles"

    Private Sub frmStatRecherche_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F6 prints the detail only while the detail button is enabled. printingDetail is raised
        ' just for the length of the ProcessPrintGrid call, and Shift is passed through. Focus
        ' moves to btPrint during printing and then back to the grid.
        If e.KeyCode = Keys.F6 Then
            If btPrintDetail.Enabled Then
                printingDetail = True
                btPrint.Select()
                ProcessPrintGrid(e.Shift)
                fgResult.Select()
                printingDetail = False
            End If

            ' Set even when printing is disabled, so F6 is consumed either way.
            e.Handled = True
        End If

    End Sub

    Private Sub btPrintDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrintDetail.Click
        printingDetail = True
        ' Reads the Shift state at click time, giving the same Shift option as the F6 path.
        ProcessPrintGrid((ModifierKeys And Keys.Shift) = Keys.Shift)
        printingDetail = False
    End Sub


#End Region

    Private Sub ucDateASel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateASel.ValueChanged
        ' A changed date range disables the action buttons. They stay disabled until
        ' EnableActionButtons is called with True elsewhere in the class.
        EnableActionButtons(False)
    End Sub

    Private Sub ucDateVSel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateVSel.ValueChanged
        EnableActionButtons(False)
    End Sub

#Region "filter"

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FindArt(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FindArt
        ProcessStartSearch()
    End Sub

    Private Sub btVendeur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btVendeur.Click
        SelectVendeur()
    End Sub

    Private Sub btClient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClient.Click
        SelectClient()
    End Sub

    Private Sub chkNoCumul_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoCumul.CheckedChanged
        ' Non-cumulated mode exposes custom menus 1 and 2. Leaving it hides them along with the
        ' store order and receipt columns and QttACom.
        If chkNoCumul.Checked Then
            AddCustomMenu(1, "Exporter en PHL", Nothing)
            AddCustomMenu(2, "Export détail magasins", Nothing)
        Else
            HideCustomMenu(1)
            HideCustomMenu(2)

            fgResult.Cols(ColDef.LastDateCom).Visible = False 'Date commande magasin
            fgResult.Cols(ColDef.LastQttCom).Visible = False 'qtt commande magasin
            fgResult.Cols(ColDef.LastDateLivr).Visible = False 'date réception magasin
            fgResult.Cols(ColDef.LastQttLivr).Visible = False 'qtt reçu magasin

            fgResult.Cols(ColDef.QttACom).Visible = False

        End If

        ' The order-preparation button needs both store statistics and non-cumulated mode. It is
        ' updated on every toggle.
        btPrepareCommande.Visible = (_typeStat = TypeStatEnum.Magasin And chkNoCumul.Checked)
    End Sub

    Private Sub btPostFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPostFilter.Click
        PostFilter()
    End Sub

#End Region

#Region "grouping"
    Private Sub cbGroupement_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupement.SelectedIndexChanged
        ' Skipped during form initialisation, so filling the combo does not trigger a regroup.
        If initializingForm Then Return
        ChangeGroupingOrder(CType(cbGroupement.SelectedValue, GroupColsEnum))
    End Sub
#End Region

    Private Sub fgResult_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.StartEdit
        ' In tree mode, node (group) rows cannot be edited. Only detail rows accept edits.
        If isTreeMode AndAlso fgResult.Rows(e.Row).IsNode Then e.Cancel = True
    End Sub

    Private Sub chkArticlesNonVendus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArticlesNonVendus.CheckedChanged

        ' Unsold articles require non-cumulated mode. Setting chkNoCumul here runs its handler
        ' when the value changes. Unchecking does not revert chkNoCumul, and only disables the
        ' "with stock" option without clearing its checked state.
        If chkArticlesNonVendus.Checked Then
            chkNoCumul.Checked = True
            chkArticlesNonVendusAvecStocks.Enabled = True
        Else
            chkArticlesNonVendusAvecStocks.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Sélectionne ou désélectionne les dépôts
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btSelectDepots_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSelectDepots.Click
        SelectEntrepotList()
    End Sub


    Private Sub btPrepareCommande_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrepareCommande.Click
        PreparationCommande()
    End Sub
    Private Sub btValidCommande_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btValidCommande.Click
        ValidationCommande()
    End Sub

    ''' <summary>
    ''' Valide les bons de commande préparés pour les dépôts sélectionnés
    ''' Prépare un BL pour chaque dépôts fournisseur de la sélection
    ''' Valide tous les BR magasin des achats du fournisseur sélectionnés jusque à la date de stats
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btDisposDepot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDisposDepot.Click
        AjoutDisposEntrepot()
    End Sub

    ''' <summary>
    ''' Adds conditions to the search fill. A non-zero filter length counts as True. For example,
    ''' _idVendeur = 12 adds "idVendeur = 12".
    ''' </summary>
    Private Sub DSRechStat_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSRechStat.BeforeFill
        Dim filter As String = UcProdFilter1.Filter
        If filter.Length Then e.Filter.Add(New FilterCondition(DSRechStat, _currentDv.TableViewName, filter))

        If _idVendeur <> -1 Then
            e.Filter.Add(New FilterCondition(DSRechStat, _currentDv.TableViewName, "idVendeur = " & _idVendeur))
        End If

        ' The client condition is left out for table views whose name starts with "RechStatA",
        ' even when a client is selected.
        If _idClient <> -1 AndAlso Not _currentDv.TableViewName.StartsWith("RechStatA") Then
            e.Filter.Add(New FilterCondition(DSRechStat, _currentDv.TableViewName, "idClient = " & _idClient))
        End If

    End Sub

    ''' <summary>
    ''' The zoom fill is always limited to the model in _idModPrint. Stores come from magView for
    ''' the current post when all are selected, otherwise from the user's rows in filterMag.
    ''' </summary>
    Private Sub DSZoomStat_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSZoomStat.BeforeFill
        e.Filter.Add(New FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idMod=" & _idModPrint))
        If gMagSelector.AllElemSelected Then
            e.Filter.Add(New FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idMag in (select idMag from magView where idPoste=" & MyPoste.PosteId & ")"))
        Else
            e.Filter.Add(New FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idMag in (select id from filterMag where uid=" & gDBConfigMgr.userId & ")"))
        End If

        If _idVendeur <> -1 Then
            e.Filter.Add(New FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idVendeur = " & _idVendeur))
        End If
    End Sub

#Region "save/load dialog options"

    Protected Overrides Sub SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, chkNoCumul)
        gDialogOptMgr.SetOption(Me, "typeVente", CStr(CInt(UcGCFilterTypeVente.SelectedMode)))

        'Menu colonnes
        For Each key As ColMenu In [Enum].GetValues(GetType(ColMenu))
            ' Each menu state is stored as the text "True" or "False" under the member's name.
            gDialogOptMgr.SetOption(Me, key.ToString(), _colGroupValues(key).ToString())
        Next

        ' Only the depot ids (the keys of _entrepots) are saved. RefreshEntrepotLst rebuilds the
        ' list from them on load.
        gDialogOptMgr.SetOption(Me, "depots", _entrepots.Keys.ToList())

        MyBase.SaveDialogOptions(Me)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkNoCumul, False)
        ' The sale type defaults to mode 0 when no option is saved.
        UcGCFilterTypeVente.SelectedMode = CInt(gDialogOptMgr.GetOption(Me, "typeVente", "0"))

        For Each key As ColMenu In [Enum].GetValues(GetType(ColMenu))
            ' A missing option defaults to "False", so every column group starts hidden on first
            ' use.
            _colGroupValues(key) = CBool(gDialogOptMgr.GetOption(Me, key.ToString, "False"))
        Next

        AddColMenu("Stocks", ColMenu.Stocks, _colGroupValues(ColMenu.Stocks))
        AddColMenu("Stock dépôts", ColMenu.StockDepots, _colGroupValues(ColMenu.StockDepots))
        AddColMenu("Stock en commande", ColMenu.StockCommande, _colGroupValues(ColMenu.StockCommande))
        AddColMenu("Marge", ColMenu.Marge, _colGroupValues(ColMenu.Marge))
        AddColMenu("Premier A/V", ColMenu.PremierAchatVente, _colGroupValues(ColMenu.PremierAchatVente))
        AddColMenu("Dernier A/V", ColMenu.DernierAchatVenteStock, _colGroupValues(ColMenu.DernierAchatVenteStock))
        ' The brand statistic type gets no CA, weeks-of-stock or discount menu, although their
        ' stored states are still loaded above.
        If _typeStat <> TypeStatEnum.Marque Then
            AddColMenu("C.A. HT", ColMenu.CA, _colGroupValues(ColMenu.CA))
            AddColMenu("Semaines de stock", ColMenu.SemainesStock, _colGroupValues(ColMenu.SemainesStock))
            AddColMenu("Remise", ColMenu.Remise, _colGroupValues(ColMenu.Remise))
        End If
        AddColMenu("Critères", ColMenu.Criteres, _colGroupValues(ColMenu.Criteres))
        AddColMenu("Observation", ColMenu.Observation, _colGroupValues(ColMenu.Observation))
        AddColMenu("Référence", ColMenu.Reference, _colGroupValues(ColMenu.Reference))
        AddColMenu("couleur/taille", ColMenu.CoulTaille, _colGroupValues(ColMenu.CoulTaille))

        'Liste des dépôts
        Dim lst As List(Of Integer) = gDialogOptMgr.GetLstOption(Me, "depots")
        ' The depot list is refreshed before PrepareGrid2, so the rebuilt grid uses both the
        ' restored depots and the column states.
        RefreshEntrepotLst(lst)

        PrepareGrid2()

        MyBase.LoadDialogOptions(Me)
    End Sub

#End Region

End Class
