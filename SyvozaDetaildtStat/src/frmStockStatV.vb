' Searches stock and shows it in a grid, one row per article or one row per model depending on
' chkNoCumul, with quantities, purchase and sale values and matching sales figures. The
' constructor sets up the columns and four ribbon toggles. LoadDialog sets price rights, and
' PrepareGrid builds the header band. FillGrid then fills two data sets, whose BeforeFill handlers
' add the product filter, and joins each stock row to its sales row by article or model id.
' Criteria text is cached per model in hashModCrit and shared by FillGrid and the criteria toggle,
' and toggle states persist through the dialog options.
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slStVt
Imports Syvoza.slStock
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports C1.Data
Imports C1.Win.C1FlexGrid
Imports C1.C1Preview
Imports C1.Win.C1Ribbon

Public Class frmStockStatV
    Inherits frmBaseRech

    ''' <summary>
    ''' Column indexes of fgResult; the order must match myColList item for item, because the list
    ''' is indexed by these values (ColList(colDef.fourn)), and lastCol equals the column count, 32.
    ''' </summary>
    Private Enum colDef
        sel = 0
        idArt
        ean
        fourn
        cat
        image
        scat
        model
        couleur
        taille
        longueur
        observation
        reference
        designationArt
        criteres
        qtt
        emplacement
        pam
        pa
        pat
        pvm
        pvt
        margePV
        qttVendu
        pVendu
        idMod
        idCoul
        idTail
        idLong
        idCat
        idFourn
        poids
        lastCol
    End Enum

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr
    ''' <summary>
    ''' Stock view chosen for the current mode in FillGrid; DSStockArt_BeforeFill reads its
    ''' TableViewName, so it must be set before DSStockArt is filled.
    ''' </summary>
    Private currentDV As C1DataView
    Private idModPrint As Integer
    Private idCoulPrint As Integer
    Private idGroup As Integer
    Private canViewPAM As Boolean = False
    Private canChangePV As Boolean = False
    ''' <summary>
    ''' Criteria text per model id, filled lazily by FillGrid and by the criteria toggle so each
    ''' model is looked up at most once until CloseForm clears it.
    ''' </summary>
    Private hashModCrit As New Dictionary(Of Integer, String)
    private WithEvents _cmdShowCritCol as new C1.Win.C1Ribbon.RibbonToggleButton
    private WithEvents _cmdShowObsCol as new C1.Win.C1Ribbon.RibbonToggleButton
    private WithEvents _cmdShowRefCol as new C1.Win.C1Ribbon.RibbonToggleButton
    private WithEvents _cmdShowDesArtCol as new C1.Win.C1Ribbon.RibbonToggleButton
    ''' <summary>
    ''' One descriptor per colDef value in the same order; the id and poids columns are hidden
    ''' numeric columns used for zooming, grouping and lookups rather than display.
    ''' </summary>
    private myColList as New List(Of cGridColDesc) from { _
        New cGridColDesc(My.Resources.ButtonSel, CGridColDesc.gridColType.CheckBox,CGridColDesc.CellEditStyleType.Combo),
        New cGridColDesc(My.Resources.ButtonNumero, GetType(long)),  _
        New cGridColDesc(My.Resources.ButtonEAN, CGridColDesc.gridColType.Str, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc(My.Resources.ButtonFournisseur, CGridColDesc.gridColType.Str), _
        New cGridColDesc(My.Resources.ButtonCategorie, CGridColDesc.gridColType.Str), _
        New cGridColDesc(String.Empty, CGridColDesc.gridColType.image, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc(My.Resources.ButtonSousCategorie, CGridColDesc.gridColType.Str), _
        New cGridColDesc(My.Resources.TxtModele, CGridColDesc.gridColType.Str), _
        New cGridColDesc(My.Resources.ButtonCoul, CGridColDesc.gridColType.Str), _
        New cGridColDesc(My.Resources.ButtonTail, CGridColDesc.gridColType.Str), _
        New cGridColDesc(My.Resources.ButtonLong, CGridColDesc.gridColType.Str), _
        New cGridColDesc("Observation", CGridColDesc.gridColType.Str, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("Référence", CGridColDesc.gridColType.Str, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("Désignation", CGridColDesc.gridColType.Str, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc(My.Resources.ButtonCriteres, CGridColDesc.gridColType.Str, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc(My.Resources.ButtonQte, CGridColDesc.gridColType.Numeric, 2), _
        New cGridColDesc("Emplacement", CGridColDesc.gridColType.Str, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc(My.Resources.ButtonPAMoyen,CGridColDesc.gridColType.Money), _
        New cGridColDesc(My.Resources.ButtonDernierPA, CGridColDesc.gridColType.Money), _
        New cGridColDesc("Total P.A.M.", CGridColDesc.gridColType.Money, 2), _
        New cGridColDesc(My.Resources.ButtonPV, CGridColDesc.gridColType.Money), _
        New cGridColDesc(My.Resources.ButtonTotal, CGridColDesc.gridColType.Money, 2), _
        New cGridColDesc(My.Resources.ButtonMarge, CGridColDesc.gridColType.Percent), _
        New cGridColDesc("Quantité", CGridColDesc.gridColType.Numeric, 2), _
        New cGridColDesc("Prix", CGridColDesc.gridColType.Money, 2), _
        New cGridColDesc("idMod", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("idCoul", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("idTail", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("idLong", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("idCat", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("idFourn", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER), _
        New cGridColDesc("poids", CGridColDesc.gridColType.HiddenNumeric, CGridColDesc.cellStyleKey.LSTYLECENTER) _
        }

    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ' Panneau de filtrage
        if not me.DesignMode then
            ' The designer-created filter is swapped for a quick or full filter built from it,
            ' then added back to szDialog so it takes the same place in the layout.
            szDialog.Controls.Remove(UcProdFilter1)
            if slBase.defs.MyPoste.LoadSimpleProductFilter then
                UcProdFilter1 = New ucProdFilterQuick(UcProdFilter1)
            else
                UcProdFilter1 = New ucProdFilter(UcProdFilter1)
            end if
            szDialog.Controls.Add(UcProdFilter1)
        end if
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        tr.TraceTimer = True
        ColList = myColList
        ' Each call ties a column to two others; the pairs mirror FillGrid, where pam is PA
        ' divided by qtt, pvm is PV divided by qtt, and the margin is set against pvt and pat.
        AddAverageCol(colDef.pam, colDef.pat, colDef.qtt)
        AddAverageCol(colDef.pvm, colDef.pvt, colDef.qtt)
        AddAverageCol(colDef.margePV, colDef.pvt, colDef.pat)

        _cmdShowCritCol.SmallImage = My.Resources.Criteres_16
        _cmdShowCritCol.Text = My.Resources.ButtonAfficherLesCriteres
        ' The four toggles go in at consecutive positions 9 to 12, in this order, since each
        ' insert shifts the items after it.
        stBarMenu.Items.Insert(9, _cmdShowCritCol)

        _cmdShowObsCol.SmallImage = My.Resources.Observation_16
        _cmdShowObsCol.Text = "Afficher les observations"
        stBarMenu.Items.Insert(10, _cmdShowObsCol)

        _cmdShowRefCol.SmallImage = My.Resources.Observation_16
        _cmdShowRefCol.Text = "Afficher la référence modèle"
        stBarMenu.Items.Insert(11, _cmdShowRefCol)

        _cmdShowDesArtCol.SmallImage = My.Resources.Observation_16
        _cmdShowDesArtCol.Text = "Afficher la désignation article"
        stBarMenu.Items.Insert(12, _cmdShowDesArtCol)

        fgAllowEdit = True
        fgAllowGrouping = True

        ' Row 0 carries the merged group captions set in PrepareGrid.
        FixedRows = 2
        frozenCols = 2

        ' Initialisation des directives d'impression
        modelCol = colDef.idMod
        supportPrintingDetail = True
    End Sub

    Public overloads Function ShowDialog() As DialogResult
        Return (MyBase.ShowDialog())
    End Function

    ' Initialisation du dialogue
    Protected Overrides Sub InitializeDialog()
        tr.TraceFunctionEntry(False)

        MyBase.InitializeDialog()

        ' Création du filtre article
        tr.TraceTime("avant ucProdFilter.Init")
        ' The filter is initialised after the base dialog so the controls it uses already exist.
        UcProdFilter1.Init(False)
        tr.TraceTime("après ucProdFilter.Init")

        tr.TraceFunctionExit()
    End Sub

    Protected Overrides Sub LoadDialog()
        ' PAM figures are shown only with the PAM right and when this post is central or the
        ' single selected store is this post's own store.
        canViewPAM = CanViewPAMCaisse() AndAlso (slBase.defs.MyPoste.IsCentral OrElse elemSel.MonoSelectionId = slBase.defs.MyPoste.IdMag)
        canChangePV = (slBase.defs.MyPoste.IsCentral OrElse elemSel.MonoSelectionId = slBase.defs.MyPoste.IdMag) AndAlso slCommun.defs.gAdminOptMgr.HasRight(posteAccess.OA_ModifListePrix_Distrib)

        ' PAM, total PAM and margin columns are hidden together, since the margin is derived from
        ' the hidden total.
        fgResult.Cols(colDef.pam).Visible = canViewPAM
        fgResult.Cols(colDef.pat).Visible = canViewPAM
        fgResult.Cols(colDef.margePV).Visible = canViewPAM
        MyBase.LoadDialog()
    End Sub

    Protected Overrides Sub CloseForm()
        MyBase.CloseForm()
        ' Emptied after the base close so criteria are reloaded on the next opening.
        hashModCrit.Clear()
    End Sub

    ' Préparation de la grille de résultats
    Protected Overrides Sub PrepareGrid()
        Dim r As Row

        ' Set on the descriptor before the base builds the grid, so the supplier column is created
        ' with this visibility.
        ColList(colDef.fourn).Visible = CanShowFourn()
        MyBase.PrepareGrid()

        ' Valeurs par défaut
        fgResult.Cols(colDef.criteres).Visible = _cmdShowCritCol.Pressed
        fgResult.Cols(colDef.observation).Visible = _cmdShowObsCol.Pressed
        fgResult.Cols(colDef.reference).Visible = _cmdShowRefCol.Pressed
        ' The article designation only exists in article mode, so the toggle alone cannot show it
        ' in model mode.
        fgResult.Cols(colDef.designationArt).Visible = _cmdShowDesArtCol.Pressed And chkNoCumul.Checked

        ' Ligne de pavé
        r = fgResult.Rows(0)
        r.AllowMerging = True
        r.TextAlign = TextAlignEnum.CenterCenter
        r.Style.Font = New Font(r.Style.Font, FontStyle.Bold)
        Dim c As CellRange = fgResult.GetCellRange(0, colDef.pam, 0, colDef.pat)
        c.Data = My.Resources.TxtPrixDAchat
        c = fgResult.GetCellRange(0, colDef.pvm, 0, colDef.margePV)
        c.Data = My.Resources.TxtPrixDeVente
        c = fgResult.GetCellRange(0,colDef.qttVendu,0,colDef.pVendu)
        c.Data = "Stats vente"
        c = fgResult.GetCellRange(0, colDef.fourn, 0, colDef.criteres)
        c.Data = My.Resources.TxtDesignation

        fgResult.Cols(colDef.pa).Visible = CanViewPA()

        'Redéfinition de la largeur des colonnes pour être plus esthétique
        fgResult.AutoSizeCols()

    End Sub


    ' Redéfinit la visibilité des colonnes de la grille en fonction du mode "non cumul" ou cumul par modèle, anciennement de la callback fgResult_Fill
    Private Sub ChangeVisuOnFill()

        ' Run on every search because the mode can change between searches; article-only columns
        ' are shown in article mode and hidden in model mode.
        If chkNoCumul.Checked Then

            ' Si affichage par article
            fgResult.Cols(colDef.couleur).Visible = True
            fgResult.Cols(colDef.longueur).Visible = slCommun.defs.gGlobalOptions.UseLongueur
            fgResult.Cols(colDef.taille).Visible = True
            fgResult.Cols(colDef.idArt).Visible = True
            fgResult.Cols(colDef.ean).Visible = slBase.defs.MyPoste.ShowEAN
            fgResult.Cols(colDef.designationArt).Visible = _cmdShowDesArtCol.Pressed
            fgResult.Cols(colDef.pa).Visible = CanViewPA()
            ' The location column needs exactly one selected store and IsToto; with several stores
            ' a single location would not apply.
            fgResult.Cols(colDef.emplacement).Visible = slCommun.defs.gMagSelector.SelectedElemCount = 1 And slConnect.defs.gDBConfigMgr.IsToto

        Else

            ' Si affichage par modele
            fgResult.Cols(colDef.couleur).Visible = False
            fgResult.Cols(colDef.longueur).Visible = False
            fgResult.Cols(colDef.taille).Visible = False
            fgResult.Cols(colDef.idArt).Visible = False
            fgResult.Cols(colDef.ean).Visible = False
            fgResult.Cols(colDef.designationArt).Visible = False
            fgResult.Cols(colDef.emplacement).Visible = False

        End If


    End Sub

    Protected Overrides Function FillGrid() As Integer
        Dim nbLigne As Integer = 0
        Dim idL As Integer
        Dim stEmplacement As String = ""

        tr.TraceFunctionEntry(False)

        ' Article mode reads the article view sorted by idArt; model mode reads the cumulated view
        ' sorted by idMod. The sales view is sorted on the same key so Find below can search it.
        If chkNoCumul.Checked Then
            currentDV = dvArt
            ' The sort is cleared before the view name changes, so the old key is not applied to
            ' the new view.
            dvRechStockStatV.Sort = ""
            dvRechStockStatV.TableViewName = "RechStockStatVArt"
            dvRechStockStatV.Sort = "idArt"
        Else
            currentDV = dvRechStock
            dvRechStockStatV.Sort = ""
            dvRechStockStatV.TableViewName = "RechStockStatV"
            dvRechStockStatV.Sort = "idMod"
        End If
        BeginDatabaseSearch()

        tr.TraceTime("Debut recherche")

        ' currentDV was set above, so DSStockArt_BeforeFill builds its conditions on the right
        ' view.
        DSStockArt.Clear()
        DSStockArt.Fill(currentDV.TableViewName)
        ucDateVSel.Store()
        DSRechStockStatV.Clear()
        DSRechStockStatV.Fill(dvRechStockStatV.TableViewName)
        tr.TraceTime("Fin recherche.")

        EndDatabaseSearch()
        If currentDV.Count = 0 Then
            tr.TraceFunctionExit("0")
            FillGrid = 0
        Else
            Dim dr As C1DataRow
            Dim stk As Decimal
            Dim idMod As Integer

            ' Modifications de l'affichage des colonnes de la grille en fonction du mode "non cumul" ou cumul par modèle
            ChangeVisuOnFill()

            ' Remplissage de la grille
            For nbLigne = 0 To currentDV.Count - 1
                Dim gridRow As Row

                ' Progress is the fraction of rows done, e.g. row 50 of 200 gives 0.25.
                StepProgressBar(nbLigne / currentDV.Count)
                dr = currentDV.Item(nbLigne)
                gridRow = fgResult.Rows.Add()
                stk = CType(dr.Item("qtt"), Decimal)
                With gridRow
                    .Item(colDef.sel) = False
                    .Item(colDef.fourn) = dr.Item("fourn")
                    .Item(colDef.model) = dr.Item("nomMod")
                    .Item(colDef.observation) = dr.Item("obsMod")
                    .Item(colDef.reference) = dr.Item("refMod")
                    .Item(colDef.cat) = dr.Item("cat")
                    .Item(colDef.scat) = dr.Item("SCat")
                    .Item(colDef.qtt) = stk
                    .Item(colDef.pat) = dr.Item("PA")
                    .Item(colDef.pvt) = dr.Item("PV")
                    .Item(colDef.pa) = dr.Item("dernierPA")
                    .Item(colDef.idCat) = dr.Item("idCat")
                    .Item(colDef.idFourn) = dr.Item("idFourn")
                    ' Weight and location exist only in the article view. Any error reading them
                    ' is ignored and the row still fills, but a failure on poids leaves location
                    ' unset too.
                    If currentDV Is dvArt Then
                        Try
                            .Item(colDef.poids) = dr.Item("poids")
                            stEmplacement = dr.Item("emplacement").ToString
                            ' A location of "||" is shown as empty.
                            .Item(colDef.emplacement) = If(stEmplacement = "||", "", stEmplacement)
                        Catch
                        End Try
                    End If
                    ' With zero stock the averages cannot come from the totals, so the row's own
                    ' PAM and PVM are used; otherwise e.g. PA 150 and qtt 3 gives pam 50.
                    If stk = 0 Then
                        .Item(colDef.pam) = CV.CMoney(dr.Item("PAM"))
                        .Item(colDef.pvm) = CV.CMoney(dr.Item("PVM"))
                    Else
                        .Item(colDef.pam) = CV.CMoney(CDbl(dr.Item("PA")) / CDbl(stk))
                        .Item(colDef.pvm) = CV.CMoney(CDbl(dr.Item("PV")) / CDbl(stk))
                    End If
                    idMod = CType(dr.Item("idMod"), Integer)
                    If chkNoCumul.Checked Then
                        .Item(colDef.couleur) = dr.Item("couleur")
                        .Item(colDef.idArt) = dr.Item("id")
                        .Item(colDef.ean) = dr.Item("codeB_EAN")
                        .Item(colDef.designationArt) = dr.Item("designation")
                        .Item(colDef.taille) = dr.Item("taille")
                        .Item(colDef.longueur) = dr.Item("longueur")
                        .Item(colDef.idMod) = idMod
                        .Item(colDef.idCoul) = dr.Item("idCoul")
                        .Item(colDef.idTail) = dr.Item("idTail")
                        .Item(colDef.idLong) = dr.Item("idLong")
                    Else
                        .Item(colDef.idMod) = idMod
                    End If

                    ' Vérification de la liste des critères
                    If fgResult.Cols(colDef.criteres).Visible Then
                        If Not hashModCrit.ContainsKey(idMod) Then
                            hashModCrit(idMod) = GetModCrit(idMod)
                        End If
                        .Item(colDef.criteres) = hashModCrit(idMod)
                    End If

                    ' Recherche de la vente concernant l'article
                    If chkNoCumul.Checked Then
                        ' The key passed to Find must match the view's sort: the article id in
                        ' article mode, the model id in model mode. A negative result means no
                        ' sales, leaving both sales cells empty.
                        idL = dvRechStockStatV.Find(dr.Item("id"))
                    Else
                        idL = dvRechStockStatV.Find(idMod)
                    End If
                    If idL >= 0 Then
                        ' dr is reused for the sales row; the stock row is no longer needed past
                        ' this point.
                        dr = dvRechStockStatV.Item(idL)
                        .Item(colDef.qttVendu) = dr.Item("Qtt")
                        .Item(colDef.pVendu) = dr.Item("PV")
                    End If
                End With
            Next
            tr.TraceFunctionExit(currentDV.Count)
            FillGrid = currentDV.Count
        End If
    End Function

    ''' <summary>
    ''' The last purchase price total is a quantity-weighted sum rather than a plain column sum:
    ''' rows with qtt 2 at 10 and qtt 2.5 at 4 give 20 + 10 = 30.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        MyBase.ComputeTotal(clearGrid)
        With fgResult.Rows(totalRow)
            If fgResult.Cols(colDef.pa).Visible Then
                Dim dblPaTotal As Double = 0
                Dim i As Integer

                For i = firstDataRow To lastDataRow
                    ' The quantity keeps its fractional part (2.5 stays 2.5).
                    dblPaTotal = dblPaTotal + CDbl(fgResult(i, colDef.qtt)) * CDbl(fgResult(i, colDef.pa))
                Next
                .Item(colDef.pa) = dblPaTotal
            End If
        End With
    End Sub

    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        ' Article mode opens the consultation on the exact colour, size and length, with -1 as the
        ' second argument; model mode opens on the model only. An OK result reruns the search so
        ' the grid reflects any change.
        Using f = New frmStockConsult
            If chkNoCumul.Checked Then
                f.SetModelData(CInt(gridRow.Item(colDef.idMod)), -1, CInt(gridRow.Item(colDef.idCoul)), CInt(gridRow.Item(colDef.idTail)), CInt(gridRow.Item(colDef.idLong)))
            Else
                f.SetModelData(CInt(gridRow.Item(colDef.idMod)))
            End If
            If f.ShowDialog(slCommun.defs.gMagSelector.AllElemSelected) = Windows.Forms.DialogResult.OK Then
                ProcessStartSearch()
            End If
        End Using
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return String.Format(My.Resources.TxtFormatDetailDesStocksAu0, Now.date.ToShortDateString)
    End Function

    Protected Overrides Sub PrepareHeaders()
        Dim stLib As String

        ' The table starts from the product filter header when a filter is set, else an empty
        ' header table, then gets one line describing the quantity and cumul choices.
        SetDefaultHeaderTable(Nothing)

        If UcProdFilter1.HasFilter Then
            filterTable = UcProdFilter1.GetFilterHeader(CP)
        Else
            filterTable = CP.PrepareHeaderTable
        End If
        stLib = ""

        If chkDisplayStockZero.Visible Then
            If chkDisplayStockZero.Checked Then
                stLib = My.Resources.TxtOuNulles
            Else
                stLib = My.Resources.TxtEtNonNulles
            End If
        End If
        ' For example, zero stock shown in model mode gives TxtToutesQuantites followed by
        ' TxtCumulAuModele.
        If chkDisplayStockZero.Checked Then
            stLib = My.Resources.TxtToutesQuantites
        Else
            stLib = My.Resources.TxtQuantitesNonNulles
        End If
        If Not chkNoCumul.Checked Then stLib = stLib + My.Resources.TxtCumulAuModele
        ' The line is added after the existing rows, at index Rows.Count.
        CP.AddTableText(filterTable, filterTable.Rows.Count, 0, stLib, CGridPrinter.PrintStyleEnum.Normal, True)
    End Sub

    Private Sub fgResult_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.AfterEdit

    End Sub

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        ' A filter change disables the action buttons until a new search is run.
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FindArt(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FindArt
        ProcessStartSearch()
    End Sub

    Private Sub _cmdShowCritCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowCritCol.PressedChanged
       ' Turning the toggle on fills criteria for rows already in the grid, using the same cache
       ' as FillGrid; turning it off only hides the column.
       fgResult.Cols(colDef.Criteres).Visible = _cmdShowCritCol.Pressed
       If _cmdShowCritCol.Pressed Then
          For i As Integer = firstDataRow To lastDataRow
             ' Rows with an empty model id are skipped, so no criteria lookup is made for them.
             If fgResult(i, colDef.idMod) IsNot Nothing Then
                Dim idMod As Integer = CInt(fgResult(i, colDef.idMod))
                If Not hashModCrit.ContainsKey(idMod) Then
                   hashModCrit(idMod) = GetModCrit(idMod)
                End If
                fgResult(i, colDef.criteres) = hashModCrit(idMod)
             End If
          Next
       End If
    End Sub

    Private Sub _cmdShowObsCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowObsCol.PressedChanged
       fgResult.Cols(colDef.Observation).Visible = _cmdShowObsCol.Pressed
    End Sub

    Private Sub _cmdShowRefCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowRefCol.PressedChanged
       fgResult.Cols(colDef.Reference).Visible = _cmdShowRefCol.Pressed
    End Sub

    Private Sub _cmdShowDesArtCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowDesArtCol.PressedChanged
       ' Same rule as in PrepareGrid: the designation shows only in article mode.
       fgResult.Cols(colDef.DesignationArt).Visible = _cmdShowDesArtCol.Pressed And chkNoCumul.Checked
    End Sub

    Private Sub DSStockArt_BeforeFill(sender As Object, e As FillEventArgs) Handles DSStockArt.BeforeFill
        Dim stFilter As String = UcProdFilter1.Filter

        ' A non-empty filter string counts as True. The zero-stock condition is added only when
        ' zero quantities are not wanted.
        If stFilter.Length Then e.Filter.Add(New FilterCondition(DSStockArt, currentDV.TableViewName, stFilter))
        If Not chkDisplayStockZero.Checked Then e.Filter.Add(New FilterCondition(DSStockArt, currentDV.TableViewName, "qtt <> 0"))
    End Sub

    Private Sub DSRechStockStatV_BeforeFill(sender As Object, e As FillEventArgs) Handles DSRechStockStatV.BeforeFill
        Dim stFilter As String = UcProdFilter1.Filter

        ' The sales fill gets only the product filter, with no quantity condition; rows whose id
        ' matches no stock row are never read.
        If stFilter.Length Then e.Filter.Add(New FilterCondition(DSRechStockStatV, dvRechStockStatV.TableViewName, stFilter))
    End Sub

    ' Sauvegarde des options d'affichage du formulaire
    Protected Overrides Sub SaveDialogOptions()

        slBase.defs.gDialogOptMgr.SetOption(Me, chkDisplayStockZero)
        slBase.defs.gDialogOptMgr.SetOption(Me, chkNoCumul)

        ' Toggle states are stored as the strings from Boolean.ToString, which LoadDialogOptions
        ' parses back under the same keys.
        slBase.defs.gDialogOptMgr.SetOption(Me, "ShowCritCol", _cmdShowCritCol.Pressed.ToString())
        slBase.defs.gDialogOptMgr.SetOption(Me, "ShowObsCol", _cmdShowObsCol.Pressed.ToString())
        slBase.defs.gDialogOptMgr.SetOption(Me, "ShowRefCol", _cmdShowRefCol.Pressed.ToString())
        slBase.defs.gDialogOptMgr.SetOption(Me, "ShowDesArtCol", _cmdShowDesArtCol.Pressed.ToString())
    End Sub

    ' Lecture des options d'affichage du formulaire
    Protected Overrides Sub LoadDialogOptions()

        slBase.defs.gDialogOptMgr.GetOption(Me, chkDisplayStockZero, False)
        slBase.defs.gDialogOptMgr.GetOption(Me, chkNoCumul, False)

        ' Each key defaults to "False", so a toggle starts off when no option has been saved yet.
        _cmdShowCritCol.Pressed = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "ShowCritCol", "False"), Boolean)
        _cmdShowObsCol.Pressed = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "ShowObsCol", "False"), Boolean)
        _cmdShowRefCol.Pressed = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "ShowRefCol", "False"), Boolean)
        _cmdShowDesArtCol.Pressed = CType(slBase.defs.gDialogOptMgr.GetOption(Me, "ShowDesArtCol", "False"), Boolean)
    End Sub

End Class
