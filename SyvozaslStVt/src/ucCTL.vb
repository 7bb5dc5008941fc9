Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun

''' <summary>
''' Grille CTL d'un modèle : une colonne par élément de dataCol, une ligne par élément de dataLigne
''' (et, en arbre, sous chacune une ligne par élément de dataDet), un bloc par élément de dataBloc
''' (la longueur, choisie dans la liste en haut à droite). gridData(bloc, ligne, colonne) tient les
''' cellules ; une ligne de gridData est une ligne de la grille (fixedRows plus loin), celles des
''' regroupements restant vides. Ligne 1 et colonne 1 : les totaux.
''' </summary>
Public Class ucCTL
    Inherits UserControl

#Region "Evénements"
    ''' <summary>
    ''' SelectionInfo and SelectionData report the chosen cell's labels and element
    ''' (RefreshInfoPanel); the Clean events ask listeners to empty their display; PrintingCTLHeader
    ''' is raised before each printed grid.
    ''' </summary>
    Public Event SelectionInfo(ByVal sender As Object, ByVal e As SelectionInfoEventArgs)
    Public Event SelectionData(ByVal sender As Object, ByVal e As SelectionDataEventArgs)
    Public Event CleanSelectionInfo(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CleanSelectionData(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PrintingCTLHeader(ByVal sender As Object, ByVal e As PrintCTLHeaderEventArgs)
#End Region

#Region "Contrôles"
    Protected gbGros As GroupBox
    Protected C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Protected pbLigneType As PictureBox
    Protected WithEvents fgDetail As C1FlexGrid
    Private WithEvents cbLong As ComboBox
    ''' <summary>Jeu de données du modèle sur les vues dbo.stvtmod* (couleurs, tailles, longueurs), que le
    ''' concepteur des héritiers initialise ; la base lit ces listes par requête paramétrée (Charge).</summary>
    Protected DSModCTL As C1.Data.C1DataSet
    ''' <summary>
    ''' Views on DSModCTL, one per table view of colours, sizes and lengths.
    ''' </summary>
    Protected dvCoul, dvTail, dvLong As C1.Data.C1DataView
    Protected styleTitreV, styleTitreH, styleTotalV, styleTotalH, styleST As CellStyle
#End Region

#Region "Données"
    ''' <summary>
    ''' Row 0 holds the column titles and row 1 the column totals; gridData line l is grid row l +
    ''' fixedRows.
    ''' </summary>
    Protected fixedRows As Integer = 2
    ''' <summary>
    ''' Column 0 holds the row labels and column 1 the row totals; gridData column c is grid column
    ''' c + fixedCols.
    ''' </summary>
    Protected fixedCols As Integer = 2
    Protected dataCol, dataLigne, dataDet As CTLDataType
    Private dataBloc As CTLDataType
    ''' <summary>
    ''' Indexed (block, line, column); a Nothing entry is a cell with no element, shown empty.
    ''' </summary>
    Protected gridData(,,) As gridElem
    Protected slCoul As New cInfoListDestBon
    Protected slTail As New cInfoListDestBon
    Protected slLong As New cInfoListDestBon
    Private _slMag As New cInfoListDestBon
    ''' <summary>
    ''' Six counts, indexed by the axis value given to nbElemCTL, so that value must lie between 0
    ''' and 5.
    ''' </summary>
    Private ReadOnly nbElem(5) As Integer
    Private _listIndex As Integer
    ''' <summary>
    ''' Defaults to 0, the level of the group nodes FillCTLMGrid inserts.
    ''' </summary>
    Private _subTotalLevel As Integer
    Private printOpt As CPrintOpt
    ''' <summary>
    ''' cpCourant is the document being filled during PrintControl(cp); docPrinter is the one opened
    ''' by StartPrintDoc.
    ''' </summary>
    Private cpCourant As CGridPrinter
    Private docPrinter As CGridPrinter

    Public Property idMod As Integer
    ''' <summary>
    ''' When False the total row and column are hidden and RefreshGrid skips the totals.
    ''' </summary>
    Public Property allowTotalDisplay As Boolean = True

    Protected Property slMag As cInfoListDestBon
        Get
            Return _slMag
        End Get
        Set(ByVal value As cInfoListDestBon)
            _slMag = value
        End Set
    End Property

    ''' <summary>Nombre d'éléments d'un axe (CTL ou CTLDataType).</summary>
    Protected Property nbElemCTL(ByVal quoi As Integer) As Integer
        Get
            Return nbElem(quoi)
        End Get
        Set(ByVal value As Integer)
            nbElem(quoi) = value
        End Set
    End Property

    ''' <summary>Bloc (longueur) affiché.</summary>
    Protected ReadOnly Property ListIndex As Integer
        Get
            Return _listIndex
        End Get
    End Property

    ''' <summary>Niveau des regroupements que RecalculateSubTotalRows totalise.</summary>
    Protected WriteOnly Property subTotalLevel As Integer
        Set(ByVal value As Integer)
            _subTotalLevel = value
        End Set
    End Property

    ''' <summary>Les lignes se détaillent (dataDet) sous leur regroupement.</summary>
    Public ReadOnly Property isTree As Boolean
        Get
            Return dataDet <> CTLDataType.CTL_NONE
        End Get
    End Property
#End Region

    Public Sub New()
        ' Sorting and dragging stay off because each grid row and column is tied by position to
        ' gridData.
        fgDetail = New C1FlexGrid With {.Name = "fgDetail", .Dock = DockStyle.Fill, .AllowEditing = False,
                                        .AllowSorting = AllowSortingEnum.None, .AllowDragging = AllowDraggingEnum.None}
        fgDetail.Rows.Fixed = fixedRows
        ' Hidden until RefreshControlLayout finds several lengths used as blocks.
        cbLong = New ComboBox With {.Dock = DockStyle.Right, .Width = 110, .DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
        pbLigneType = New PictureBox With {.Name = "pbLigneType", .Dock = DockStyle.Top, .Height = 24}
        pbLigneType.Controls.Add(cbLong)
        AddHandler pbLigneType.Paint, AddressOf pbLigneType_Paint
        C1Sizer1 = New C1.Win.C1Sizer.C1Sizer With {.Name = "C1Sizer1", .Dock = DockStyle.Fill}
        C1Sizer1.Controls.Add(fgDetail)
        C1Sizer1.Controls.Add(pbLigneType)
        gbGros = New GroupBox With {.Name = "gbGros", .Dock = DockStyle.Fill, .Text = "Détail"}
        gbGros.Controls.Add(C1Sizer1)
        Controls.Add(gbGros)
        DSModCTL = New C1.Data.C1DataSet With {.Name = "DSModCTL", .DataLibrary = "slDataLibrary", .DataSetDef = "DSModCTL", .SchemaClassName = "Syvoza.slDataLibrary.DataClass"}
        dvCoul = New C1.Data.C1DataView With {.DataSet = DSModCTL, .TableViewName = "StVtModCoul"}
        dvTail = New C1.Data.C1DataView With {.DataSet = DSModCTL, .TableViewName = "StVtModTaille"}
        dvLong = New C1.Data.C1DataView With {.DataSet = DSModCTL, .TableViewName = "StVtModLong"}
        Size = New Size(520, 260)
        ' Called last because the styles are built from fgDetail's font and registered in its
        ' style collection.
        DefineStyles()
    End Sub

#Region "Axes"
    ''' <summary>
    ''' CTL_ARTICLE shares the size list; CTL_NONE and other axes get Nothing, which callers treat
    ''' as having no list.
    ''' </summary>
    Private Function Liste(ByVal quoi As CTLDataType) As cInfoListDestBon
        Select Case quoi
            Case CTLDataType.CTL_COUL : Return slCoul
            Case CTLDataType.CTL_TAIL, CTLDataType.CTL_ARTICLE : Return slTail
            Case CTLDataType.CTL_LONG : Return slLong
            Case CTLDataType.CTL_MAG : Return slMag
        End Select
        Return Nothing
    End Function

    Private Shared Function Champ(ByVal quoi As CTLDataType) As String
        Select Case quoi
            Case CTLDataType.CTL_COUL : Return "idCoul"
            Case CTLDataType.CTL_LONG : Return "idLong"
            Case CTLDataType.CTL_MAG : Return "idMag"
        End Select
        ' Sizes, articles and any other axis read the size id.
        Return "idTail"
    End Function

    ''' <summary>Libellé de l'élément pos d'un axe, tel qu'il est en base ("" hors de la liste).</summary>
    Private Function LibelleBrut(ByVal quoi As CTLDataType, ByVal pos As Integer) As String
        Dim l = Liste(quoi)
        ' Out-of-range positions, including -1, and axes without a list give an empty label rather
        ' than throwing.
        If l Is Nothing OrElse pos < 0 OrElse pos >= l.Count Then Return ""
        Return l.GetLabel(pos)
    End Function

    ''' <summary>Titre de l'élément pos d'un axe dans la grille.</summary>
    Protected Function GetLabel(ByVal quoi As CTLDataType, ByVal pos As Integer) As String
        Dim s = LibelleBrut(quoi, pos)
        If s <> "" Then Return s
        ' An empty label becomes "Qté" on the size or article axis, e.g. the single article column
        ' when the model has no sizes, and "-" elsewhere.
        Return If(quoi = CTLDataType.CTL_ARTICLE OrElse quoi = CTLDataType.CTL_TAIL, "Qté", "-")
    End Function

    Protected Function texteDataCTL(ByVal quoi As CTLDataType) As String
        Select Case quoi
            Case CTLDataType.CTL_COUL : Return "Couleur"
            Case CTLDataType.CTL_TAIL : Return "Taille"
            Case CTLDataType.CTL_LONG : Return "Longueur"
            Case CTLDataType.CTL_MAG : Return "Magasin"
            Case CTLDataType.CTL_ARTICLE : Return "Article"
        End Select
        Return ""
    End Function

    ''' <summary>Position de la ligne de données sur un axe ; un axe sans liste (longueur, article) n'a qu'une position.</summary>
    Private Function PosDans(ByVal quoi As CTLDataType, ByVal dr As C1.Data.C1DataRow) As Integer
        Dim l = Liste(quoi)
        ' Without entries, length, article and none collapse to position 0, so every row lands in
        ' the one block or column; an empty colour, size or store list gives -1 and the row is
        ' rejected.
        If l Is Nothing OrElse l.Count = 0 Then
            Return If(quoi = CTLDataType.CTL_LONG OrElse quoi = CTLDataType.CTL_ARTICLE OrElse quoi = CTLDataType.CTL_NONE, 0, -1)
        End If
        Return l.GetPosFromId(CInt(dr(Champ(quoi))))
    End Function

    ''' <summary>Place d'une ligne de données dans gridData ; faux si un de ses éléments n'est pas dans la grille.</summary>
    Protected Function GetTableIndexesFromId(ByVal dr As C1.Data.C1DataRow, ByRef bloc As Integer, ByRef ligne As Integer, ByRef col As Integer) As Boolean
        bloc = PosDans(dataBloc, dr)
        col = PosDans(dataCol, dr)
        ligne = PosDans(dataLigne, dr)
        If isTree AndAlso ligne >= 0 Then
            Dim d = PosDans(dataDet, dr)
            ' In a tree each group takes nbDet + 1 lines, its own empty line first; e.g. with 3
            ' details, group 2 and detail 1 give 2 * 4 + 1 + 1 = 10, grid row 12.
            ligne = If(d < 0, -1, ligne * (nbElemCTL(dataDet) + 1) + 1 + d)
        End If
        Return bloc >= 0 AndAlso ligne >= 0 AndAlso col >= 0
    End Function

    Private Function NbBlocs() As Integer
        ' Always at least one block, so gridData keeps a first dimension even when the length list
        ' is empty.
        Return If(dataBloc = CTLDataType.CTL_NONE, 1, Math.Max(1, nbElemCTL(dataBloc)))
    End Function

    ''' <summary>Liste (id, libellé) des lignes d'une vue.</summary>
    Protected Shared Function FillCTLList(ByVal dv As C1.Data.C1DataView, ByVal list As cInfoListDestBon, ByVal idField As String, ByVal labelField As String) As Integer
        list.Clear()
        For i As Integer = 0 To dv.Count - 1
            list.Add(CInt(dv(i)(idField)), dv(i)(labelField).ToString())
        Next
        Return list.Count
    End Function

    ''' <summary>Liste des éléments distincts de trois vues, par ordre de libellé.</summary>
    Protected Shared Function FillAndSortCTLList(ByVal dv1 As C1.Data.C1DataView, ByVal dv2 As C1.Data.C1DataView, ByVal dv3 As C1.Data.C1DataView,
                                                 ByVal list As cInfoListDestBon, ByVal idField As String, ByVal labelField As String) As Integer
        Dim vus As New SortedDictionary(Of Integer, String)
        For Each dv In {dv1, dv2, dv3}
            If dv Is Nothing Then Continue For
            For i As Integer = 0 To dv.Count - 1
                ' Keyed by id, so an id met in several views is kept once, with the label of the
                ' last view read.
                vus(CInt(dv(i)(idField))) = dv(i)(labelField).ToString()
            Next
        Next
        Dim tries As New List(Of KeyValuePair(Of Integer, String))(vus)
        ' Then ordered by label with the current culture, not by id.
        tries.Sort(Function(a, b) String.Compare(a.Value, b.Value, StringComparison.CurrentCulture))
        list.Clear()
        For Each p In tries
            list.Add(p.Key, p.Value)
        Next
        Return list.Count
    End Function

    ''' <summary>Tailles (et longueurs) du modèle idMod.</summary>
    Protected Sub PrepareTail()
        ' Both lists come from Charge, ordered by id, so idMod must be set beforehand.
        Charge(slTail, "dbo.stvtmodtaille")
        nbElemCTL(CTL.TAIL) = slTail.Count
    End Sub

    Protected Sub PrepareTailLong()
        PrepareTail()
        Charge(slLong, "dbo.stvtmodlong")
        nbElemCTL(CTL.LONG) = slLong.Count
        ' The combo gets one entry per length in list order, so its SelectedIndex matches the
        ' block index.
        cbLong.Items.Clear()
        For i As Integer = 0 To slLong.Count - 1
            cbLong.Items.Add(GetLabel(CTLDataType.CTL_LONG, i))
        Next
    End Sub

    Private Sub Charge(ByVal l As cInfoListDestBon, ByVal vue As String)
        l.Clear()
        ' Every view read here must have id, nom and idmod columns.
        For Each r As DataRow In StVtDb.Table("SELECT id, nom FROM " & vue & " WHERE idmod = @p0 ORDER BY id", idMod).Rows
            l.Add(CInt(r("id")), r("nom").ToString())
        Next
    End Sub
#End Region

#Region "Mise en place"
    ''' <summary>Remet le contrôle à vide avant un nouveau modèle.</summary>
    Protected Sub SetData()
        ' Counts and the block index go back to zero so the next RefreshControlLayout rebuilds
        ' everything from the new model's lists.
        slCoul.Clear() : slTail.Clear() : slLong.Clear() : slMag.Clear()
        Array.Clear(nbElem, 0, nbElem.Length)
        gridData = Nothing
        _listIndex = 0
        cbLong.Items.Clear()
    End Sub

    Protected Sub DefineStyles()
        ' Guard so the styles are created once although both the constructor and FillCTLMGrid call
        ' this.
        If styleTitreH IsNot Nothing Then Exit Sub
        styleTitreH = NouveauStyle("CTLTitreH", Color.Navy, Color.Empty)
        styleTitreV = NouveauStyle("CTLTitreV", Color.Navy, Color.Empty)
        styleTotalH = NouveauStyle("CTLTotalH", Color.Black, Color.LightSteelBlue)
        styleTotalV = NouveauStyle("CTLTotalV", Color.Black, Color.Lavender)
        styleST = NouveauStyle("CTLSousTotal", Color.Black, Color.Beige)
    End Sub

    Private Function NouveauStyle(ByVal nom As String, ByVal texte As Color, ByVal fond As Color) As CellStyle
        Dim s = fgDetail.Styles.Add(nom)
        s.Font = New Font(fgDetail.Font, FontStyle.Bold)
        s.ForeColor = texte
        s.BackColor = fond
        Return s
    End Function

    ''' <summary>Choisit les axes (colonnes, lignes, blocs, détail des lignes) et construit la grille vide.</summary>
    Protected Sub RefreshControlLayout(ByVal col As CTLDataType, ByVal ligne As CTLDataType, ByVal bloc As CTLDataType, ByVal det As CTLDataType)
        dataCol = col : dataLigne = ligne : dataBloc = bloc : dataDet = det
        ' The article axis always counts at least one column, even for a model without sizes.
        nbElemCTL(CTLDataType.CTL_ARTICLE) = Math.Max(1, slTail.Count)
        ' Au moins une ligne (vide dans la grille, FillCTLMGrid) : sans couleur (ventes diverses),
        ' ucCTLStat lit la ligne 0 des articles.
        Dim lignes = Math.Max(1, nbElemCTL(ligne) * If(isTree, nbElemCTL(det) + 1, 1))
        ' E.g. 4 colours as lines detailed by 3 sizes give 4 * 4 = 16 lines; without a tree, 4.
        gridData = New gridElem(NbBlocs() - 1, lignes - 1, nbElemCTL(col) - 1) {}
        ' A block index left from a model with more lengths is brought back to the first block.
        If _listIndex >= NbBlocs() Then _listIndex = 0
        Dim plusieurs = dataBloc = CTLDataType.CTL_LONG AndAlso slLong.Count > 1
        cbLong.Visible = plusieurs
        ' Setting SelectedIndex raises SelectedIndexChanged, but the handler ignores an index
        ' equal to _listIndex, so the grid is not redrawn before it is built.
        If plusieurs Then cbLong.SelectedIndex = _listIndex
        ' The empty grid must exist before PrepareGrids formats and sizes its columns; the legend
        ' is then repainted for the new axes.
        FillCTLMGrid()
        PrepareGrids()
        pbLigneType.Invalidate()
    End Sub

    ''' <summary>Grille vide : titres des colonnes (ligne 0), totaux (ligne 1, colonne 1), une ligne par élément.</summary>
    Protected Overridable Sub FillCTLMGrid()
        DefineStyles()
        ' Clearing content and resetting the row count drops earlier lines while keeping the two
        ' fixed rows.
        fgDetail.Clear(ClearFlags.Content)
        fgDetail.Rows.Count = fixedRows
        fgDetail.Cols.Count = fixedCols + nbElemCTL(dataCol)
        fgDetail.Tree.Column = 0
        fgDetail.Rows(0).Style = styleTitreH
        fgDetail.Rows(1).Style = styleTotalH
        fgDetail.Rows(1).Height = fgDetail.Rows.DefaultSize
        fgDetail.Rows(1).Visible = allowTotalDisplay
        fgDetail(1, 0) = "Total"
        fgDetail.Cols(0).Caption = texteDataCTL(dataLigne) & "/" & texteDataCTL(dataCol)
        fgDetail.Cols(0).Style = styleTitreV
        fgDetail.Cols(1).Caption = "Total"
        fgDetail.Cols(1).Style = styleTotalV
        fgDetail.Cols(1).Visible = allowTotalDisplay
        For c As Integer = 0 To nbElemCTL(dataCol) - 1
            fgDetail.Cols(c + fixedCols).Caption = GetLabel(dataCol, c)
        Next
        For l As Integer = 0 To nbElemCTL(dataLigne) - 1
            If isTree Then
                ' Each group is a level-0 node followed by its detail rows, matching the line
                ' layout of GetTableIndexesFromId.
                fgDetail.Rows.InsertNode(fgDetail.Rows.Count, 0)
                fgDetail(fgDetail.Rows.Count - 1, 0) = GetLabel(dataLigne, l)
                fgDetail.Rows(fgDetail.Rows.Count - 1).Style = styleST
                For d As Integer = 0 To nbElemCTL(dataDet) - 1
                    fgDetail.Rows.Add()(0) = GetLabel(dataDet, d)
                Next
            Else
                fgDetail.Rows.Add()(0) = GetLabel(dataLigne, l)
            End If
        Next
        If nbElemCTL(dataLigne) = 0 Then fgDetail.Rows.Add()
        SetColFormat()
        AppliqueArbre()
    End Sub

    Protected Overridable Function PrepareGrids() As Boolean
        SetColFormat()
        ResizeGrid()
        ' False when no data column exists.
        Return fgDetail.Cols.Count > fixedCols
    End Function

    Protected Overridable Sub SetColFormat()
        ' Starts at the total column so it shares the numeric type and format of the data columns.
        For i As Integer = fixedCols - 1 To fgDetail.Cols.Count - 1
            fgDetail.Cols(i).DataType = GetType(Decimal)
            fgDetail.Cols(i).Format = "#,##0.##"
        Next
    End Sub

    ''' <summary>Arbre déplié, sauf à l'impression sans expandCTL.</summary>
    Private Sub AppliqueArbre()
        ' Level 0 collapses the groups, level 1 shows their detail rows.
        If isTree Then fgDetail.Tree.Show(If(printOpt IsNot Nothing AndAlso Not printOpt.expandCTL, 0, 1))
    End Sub

    Public Sub AllowEdit(ByVal allow As Boolean)
        fgDetail.AllowEditing = allow
    End Sub

    Protected Sub ResizeGrid()
        fgDetail.AutoSizeCols()
    End Sub
#End Region

#Region "Affichage et totaux"
    ''' <summary>Affiche dans la grille les quantités du bloc choisi.</summary>
    Protected Overridable Sub RefreshGrid()
        ' Nothing to show before RefreshControlLayout has sized gridData.
        If gridData Is Nothing Then Exit Sub
        For l As Integer = 0 To gridData.GetUpperBound(1)
            For c As Integer = 0 To gridData.GetUpperBound(2)
                Dim e = gridData(ListIndex, l, c)
                ' A cell whose element is missing or has no quantity stays blank rather than
                ' showing 0.
                fgDetail(l + fixedRows, c + fixedCols) = If(e IsNot Nothing AndAlso e.hasQtt, CObj(e.qtt), Nothing)
            Next
        Next
        ' Without totals the columns are still resized to the new values.
        If allowTotalDisplay Then RecalculateTotal() Else ResizeGrid()
    End Sub

    ''' <summary>Lignes feuilles : sans regroupement sous elles (lignes de détail, regroupements vides).</summary>
    Private Function Feuilles() As Boolean()
        Dim f(fgDetail.Rows.Count - 1) As Boolean
        For r As Integer = fixedRows To f.Length - 1
            ' Rows before fixedRows stay False, so the title and total rows never enter a sum; a
            ' group is a leaf only when its range ends on itself, that is, it has no rows under
            ' it.
            f(r) = Not fgDetail.Rows(r).IsNode OrElse fgDetail.Rows(r).Node.GetCellRange().BottomRow = r
        Next
        Return f
    End Function

    Private Function Somme(ByVal r1 As Integer, ByVal r2 As Integer, ByVal c As Integer, ByVal feuilles() As Boolean) As Object
        Dim total As Decimal, vu As Boolean
        For r As Integer = r1 To r2
            Dim v = fgDetail(r, c)
            ' Group rows are skipped so their subtotals are not counted twice with the rows under
            ' them.
            If feuilles(r) AndAlso v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso v.ToString() <> "" Then
                total += CDec(v)
                vu = True
            End If
        Next
        ' Nothing when no value was found, so an empty range shows blank rather than 0.
        Return If(vu, CObj(total), Nothing)
    End Function

    ''' <summary>Chaque regroupement du niveau subTotalLevel reçoit la somme de ses lignes feuilles.</summary>
    Protected Sub RecalculateSubTotalRows()
        Dim f = Feuilles()
        For r As Integer = fixedRows To fgDetail.Rows.Count - 1
            If fgDetail.Rows(r).IsNode AndAlso fgDetail.Rows(r).Node.Level = _subTotalLevel Then
                ' The node's range runs from the group row to its last child; the sum starts one
                ' row below the group row.
                Dim fin = fgDetail.Rows(r).Node.GetCellRange().BottomRow
                For c As Integer = fixedCols To fgDetail.Cols.Count - 1
                    fgDetail(r, c) = Somme(r + 1, fin, c, f)
                Next
            End If
        Next
    End Sub

    ''' <summary>Colonne 1 : total de chaque ligne.</summary>
    Protected Sub RecalculateFirstCol()
        For r As Integer = fixedRows To fgDetail.Rows.Count - 1
            Dim total As Decimal, vu As Boolean = False
            total = 0
            For c As Integer = fixedCols To fgDetail.Cols.Count - 1
                Dim v = fgDetail(r, c)
                ' Every data column counts, group rows included, so RecalculateSubTotalRows must
                ' run first for a group's row total to be current.
                If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso v.ToString() <> "" Then total += CDec(v) : vu = True
            Next
            fgDetail(r, fixedCols - 1) = If(vu, CObj(total), Nothing)
        Next
    End Sub

    ''' <summary>Sous-totaux, totaux des lignes, puis ligne 1 : total de chaque colonne.</summary>
    Protected Sub RecalculateTotal()
        ' Order matters: subtotals fill the group rows, row totals then read them, and the leaf
        ' filter keeps group rows out of the column totals.
        If isTree Then RecalculateSubTotalRows()
        RecalculateFirstCol()
        Dim f = Feuilles()
        ' La ligne des totaux est fixe : elle reçoit le texte mis au format de sa colonne.
        For c As Integer = fixedCols - 1 To fgDetail.Cols.Count - 1
            Dim v = Somme(fixedRows, fgDetail.Rows.Count - 1, c, f)
            fgDetail(1, c) = If(v Is Nothing, Nothing, CDec(v).ToString(fgDetail.Cols(c).Format))
        Next
        ResizeGrid()
    End Sub
#End Region

#Region "Sélection"
    Protected Overridable Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1.Data.C1DataRow
        Return Nothing
    End Function

    Protected Overridable Sub HandleDoubleClick(ByVal row As Integer, ByVal col As Integer)
    End Sub

    ''' <summary>Crée l'élément d'une cellule vide que l'on saisit.</summary>
    Protected Overridable Sub CreateArticles(ByVal row As Integer, ByVal col As Integer)
        ' Heirs may leave the cell without an element; fgDetail_AfterEdit then skips
        ' ProcessCellChange.
        gridData(ListIndex, row - fixedRows, col - fixedCols) = New gridElem
    End Sub

    ''' <summary>Range la quantité saisie dans l'élément de la cellule.</summary>
    Protected Overridable Sub ProcessCellChange(ByVal row As Integer, ByVal col As Integer)
        Dim e = gridData(ListIndex, row - fixedRows, col - fixedCols)
        Dim v = fgDetail(row, col)
        ' A cleared cell keeps its element but loses its quantity, qtt falling back to 0.
        e.hasQtt = v IsNot Nothing AndAlso v.ToString() <> ""
        e.qtt = If(e.hasQtt, CDec(v), 0D)
        RecalculateTotal()
    End Sub

    ''' <summary>Valeur cachée d'une cellule (what : laquelle) changée par un héritier ; rien ici.</summary>
    Protected Overridable Sub ProcessCellHiddenChange(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)
    End Sub

    Private Function DansLesDonnees(ByVal row As Integer, ByVal col As Integer) As Boolean
        ' True only for a cell of the data area that gridData covers.
        Return gridData IsNot Nothing AndAlso row >= fixedRows AndAlso col >= fixedCols AndAlso
               row - fixedRows <= gridData.GetUpperBound(1) AndAlso col - fixedCols <= gridData.GetUpperBound(2)
    End Function

    Private Sub Libelle(ByVal e As SelectionInfoEventArgs, ByVal quoi As CTLDataType, ByVal pos As Integer)
        ' Store and other axes add no label to the event.
        Select Case quoi
            Case CTLDataType.CTL_COUL : e.Couleur = LibelleBrut(quoi, pos)
            Case CTLDataType.CTL_TAIL, CTLDataType.CTL_ARTICLE : e.Taille = LibelleBrut(quoi, pos)
            Case CTLDataType.CTL_LONG : e.Longueur = LibelleBrut(quoi, pos)
        End Select
    End Sub

    ''' <summary>Signale la cellule choisie : ses libellés (SelectionInfo) et son élément (SelectionData).</summary>
    Protected Sub RefreshInfoPanel(ByVal row As Integer, ByVal col As Integer)
        ' Row 1 and column 1, the totals, still count as a selection; only the title row and label
        ' column clear the listeners.
        If gridData Is Nothing OrElse row < 1 OrElse col < 1 OrElse row >= fgDetail.Rows.Count OrElse col >= fgDetail.Cols.Count Then
            RaiseEvent CleanSelectionInfo(Me, EventArgs.Empty)
            RaiseEvent CleanSelectionData(Me, EventArgs.Empty)
            Exit Sub
        End If
        Dim e As New SelectionInfoEventArgs With {.MultipleSel = True}
        Dim l = row - fixedRows
        If col >= fixedCols Then Libelle(e, dataCol, col - fixedCols)
        If l >= 0 Then
            ' Each line group spans sb lines, a remainder of 0 being the group row; e.g. sb = 4
            ' and l = 10 give group 2, detail 1.
            Dim sb = If(isTree, nbElemCTL(dataDet) + 1, 1)
            Libelle(e, dataLigne, l \ sb)
            If l Mod sb > 0 Then Libelle(e, dataDet, l Mod sb - 1)
        End If
        ' The block axis adds the label of the displayed block.
        Libelle(e, dataBloc, ListIndex)
        Dim elem = If(DansLesDonnees(row, col), gridData(ListIndex, l, col - fixedCols), Nothing)
        If elem IsNot Nothing Then
            e.Row = CellSelectionInfo(row, col)
            ' MultipleSel stays True unless the heir returns one data row for the cell.
            e.MultipleSel = e.Row Is Nothing
        End If
        RaiseEvent SelectionInfo(Me, e)
        If elem IsNot Nothing Then
            RaiseEvent SelectionData(Me, New SelectionDataEventArgs(elem))
        Else
            RaiseEvent CleanSelectionData(Me, EventArgs.Empty)
        End If
    End Sub

    Protected Sub SelectCell(ByVal row As Integer, ByVal col As Integer)
        ' The selection is only moved inside the grid, but listeners are updated either way.
        If row < fgDetail.Rows.Count AndAlso col < fgDetail.Cols.Count Then fgDetail.Select(row, col)
        RefreshInfoPanel(row, col)
    End Sub

    ''' <summary>Choisit la première cellule qui a un élément.</summary>
    Public Sub SelectFirstCell()
        If gridData IsNot Nothing Then
            ' Scans the displayed block line by line, then column by column; without any element
            ' the first data cell is chosen.
            For l As Integer = 0 To gridData.GetUpperBound(1)
                For c As Integer = 0 To gridData.GetUpperBound(2)
                    If gridData(ListIndex, l, c) IsNot Nothing Then SelectCell(l + fixedRows, c + fixedCols) : Exit Sub
                Next
            Next
        End If
        SelectCell(fixedRows, fixedCols)
    End Sub

    ''' <summary>
    ''' Mouse and keyboard moves both refresh the listeners.
    ''' </summary>
    Private Sub fgDetail_Choix(ByVal sender As Object, ByVal e As EventArgs) Handles fgDetail.MouseUp, fgDetail.KeyUp
        RefreshInfoPanel(fgDetail.Row, fgDetail.Col)
    End Sub

    Private Sub fgDetail_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles fgDetail.DoubleClick
        If DansLesDonnees(fgDetail.Row, fgDetail.Col) Then HandleDoubleClick(fgDetail.Row, fgDetail.Col)
    End Sub

    Private Sub fgDetail_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles fgDetail.AfterEdit
        If Not DansLesDonnees(e.Row, e.Col) Then Exit Sub
        ' A first entry in an empty cell creates its element before the quantity is stored.
        If gridData(ListIndex, e.Row - fixedRows, e.Col - fixedCols) Is Nothing Then CreateArticles(e.Row, e.Col)
        If gridData(ListIndex, e.Row - fixedRows, e.Col - fixedCols) IsNot Nothing Then ProcessCellChange(e.Row, e.Col)
    End Sub

    Private Sub cbLong_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbLong.SelectedIndexChanged
        ' Also ignores the programmatic setting made in RefreshControlLayout, which already
        ' matches _listIndex.
        If cbLong.SelectedIndex < 0 OrElse cbLong.SelectedIndex = _listIndex Then Exit Sub
        _listIndex = cbLong.SelectedIndex
        RefreshGrid()
        RefreshInfoPanel(fgDetail.Row, fgDetail.Col)
    End Sub

    ''' <summary>Légende : ce que portent lignes et colonnes ; libellé de la liste des longueurs.</summary>
    Private Sub pbLigneType_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        ' Nothing is drawn before RefreshControlLayout has chosen the axes.
        If dataCol = CTLDataType.CTL_NONE Then Exit Sub
        Dim t = "Lignes : " & texteDataCTL(dataLigne) & If(isTree, " / " & texteDataCTL(dataDet), "") & "    Colonnes : " & texteDataCTL(dataCol)
        e.Graphics.DrawString(t, Font, Brushes.Navy, 2, 5)
        ' The caption sits 70 pixels left of the combo, inside the same picture box.
        If cbLong.Visible Then e.Graphics.DrawString("Longueur :", Font, Brushes.Navy, cbLong.Left - 70, 5)
    End Sub
#End Region

#Region "Impression"
    ''' <summary>Options d'impression de la grille, dans le document d'un autre (PrintControl(cp)).</summary>
    Public Sub SetPrintMode(ByVal opt As CPrintOpt)
        ' The tree is re-applied at once, so a print without expandCTL shows only the groups.
        printOpt = opt
        AppliqueArbre()
    End Sub

    ''' <summary>Ouvre le document propre à la grille (PrintControl(forcePreview)).</summary>
    Public Sub StartPrintDoc(ByVal opt As CPrintOpt)
        SetPrintMode(opt)
        ' Portrait unless the options ask for Paysage.
        docPrinter = New CGridPrinter With {.Landscape = opt.orientation = defs.EPrintMode.Paysage}
        docPrinter.Document.DocumentName = opt.docTitle
    End Sub

    Public Sub EndPrintMode()
        ' Dropping the options re-expands the tree for screen use.
        printOpt = Nothing
        docPrinter = Nothing
        AppliqueArbre()
    End Sub

    ''' <summary>Imprime le document ouvert par StartPrintDoc, en aperçu si le poste le veut ou si forcePreview.</summary>
    Public Sub PrintControl(ByVal forcePreview As Boolean)
        ' Requires StartPrintDoc first, which creates docPrinter.
        PrintControl(docPrinter)
        docPrinter.Print(forcePreview OrElse Syvoza.slBase.defs.MyPoste.DispPrintPrev)
    End Sub

    ''' <summary>Ajoute la grille au document cp : pour chaque longueur imprimée, l'entête (PrintingCTLHeader) puis la grille.</summary>
    Public Sub PrintControl(ByVal cp As CGridPrinter)
        Dim garde = ListIndex
        ' Without options or with singleCTL only the displayed block prints; otherwise every block
        ' does, e.g. three lengths with block 1 shown print 0, 1 and 2, then block 1 returns.
        Dim premier = If(printOpt Is Nothing OrElse printOpt.singleCTL, garde, 0)
        Dim dernier = If(printOpt Is Nothing OrElse printOpt.singleCTL, garde, NbBlocs() - 1)
        ' Set for the loop so PrintingCTLHeader handlers can call PrintModeleHeader, which writes
        ' only while cpCourant is set.
        cpCourant = cp
        Try
            For b As Integer = premier To dernier
                ' Each block is loaded into fgDetail before its header and grid are added to the
                ' document.
                If b <> ListIndex Then _listIndex = b : RefreshGrid()
                RaiseEvent PrintingCTLHeader(Me, New PrintCTLHeaderEventArgs(cp))
                cp.AddGrid(fgDetail)
                cp.NewLine()
            Next
        Finally
            ' The displayed block is restored and cpCourant cleared even when printing fails.
            cpCourant = Nothing
            If ListIndex <> garde Then _listIndex = garde : RefreshGrid()
        End Try
    End Sub

    ''' <summary>Entête du modèle, couleur et longueur de la grille imprimée.</summary>
    Public Sub PrintModeleHeader(ByVal idMod As Integer)
        ' The colour appears only when the model has exactly one, and the length only when blocks
        ' are lengths.
        PrintModeleHeader(idMod, If(slCoul.Count = 1, slCoul.GetLabel(0), ""), If(dataBloc = CTLDataType.CTL_LONG, LibelleBrut(CTLDataType.CTL_LONG, ListIndex), ""))
    End Sub

    Public Overridable Sub PrintModeleHeader(ByVal idMod As Integer, ByVal couleur As String, ByVal longueur As String)
        ' Outside PrintControl there is no document to write to.
        If cpCourant Is Nothing Then Exit Sub
        Dim t = StVtDb.Table("SELECT nom, reference, fourn, cat, scat FROM dbo.stvtmodele WHERE id = @p0", idMod)
        If t.Rows.Count = 0 Then Exit Sub
        Dim m = t.Rows(0)
        Dim ref = m("reference").ToString()
        ' The reference is added in parentheses only when it is not empty.
        cpCourant.AddText("Modèle : " & m("nom").ToString() & If(ref <> "", " (" & ref & ")", ""), CGridPrinter.PrintStyleEnum.Heading2)
        Dim s = "Fournisseur : " & m("fourn").ToString() & "    Catégorie : " & m("cat").ToString() & " / " & m("scat").ToString()
        If couleur <> "" Then s &= "    Couleur : " & couleur
        If longueur <> "" Then s &= "    Longueur : " & longueur
        cpCourant.AddText(s, CGridPrinter.PrintStyleEnum.Normal)
    End Sub
#End Region

End Class
