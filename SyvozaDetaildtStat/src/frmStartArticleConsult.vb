' Shows, for one article, a grid with one row per store. Each row holds the store's stock and,
' when date ranges are given, its purchase and sales quantities, price totals and averages, plus
' quantities still to receive on orders. The caller sets the article fields, the optional date
' ranges and typeStat, then calls ShowDialog. ShowDialog loads the article detail control and
' keeps its observation before the base dialog opens. FillGrid builds the store rows first, and
' each optional section then looks up its figures by store id, so stores without a stock row never
' appear. PrepareHeaders reuses the same fields for its header lines.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools
Imports Syvoza.Detail.dtStat.EStats

Partial Public Class frmStartArticleConsult
    Inherits slBaseGrid.frmBaseRech
    Friend Property idArt As Long
    Friend Property idMod As Integer
    Friend Property ean As String
    Friend Property coul As String
    Friend Property tail As String
    Friend Property longueur As String
    Friend Property observation As String
    ''' <summary>
    ''' A date range left as Nothing hides its columns and skips its query in FillGrid; only setting
    ''' both the purchase and sales ranges shows the Coef column.
    ''' </summary>
    Friend Property ucDateASel As ucDateRange = Nothing
    Friend Property ucDateVSel As ucDateRange = Nothing
    Friend Property ucDateCom As ucDateRange = Nothing
    ''' <summary>
    ''' Chooses which figures fill PAT, PVT, the average prices and Coef: statForAll and
    ''' statForVentes take the purchase figures, statForAchats and statForStock take the sales
    ''' figures.
    ''' </summary>
    Friend Property typeStat As defs.TypeStatEnum

    Public Sub New()
        InitializeComponent()
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        MyBase.fgAllowEdit = False
        ' Instance field initializers run before this constructor body, so myColList is already
        ' filled when it is handed to the base grid.
        MyBase.ColList = myColList
    End Sub

    ''' <summary>
    ''' The article is fixed by the properties set beforehand, so selection and the search button
    ''' are turned off and AutoSearch is set instead.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        AutoSearch = True
        Me.elemSel.Enabled = False
        Me.btSearch.Visible = False
        Me.btSearch.Enabled = False
        Me.ucDetStatArt1.FixeCoulLong(True)
        Me.ucDetStatArt1.SetModelData(idMod)
        Me.ucDetStatArt1.RefreshInfo(coul, tail, longueur, idArt, ean)
        Me.ucDetStatArt1.HideData()
        ' Read after RefreshInfo so it belongs to the loaded article; PrepareHeaders prints this
        ' copy.
        observation = ucDetStatArt1.Observation
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer

        ' Each quantity and price column shows only when its date range was given; store name and
        ' stock always show.
        fgResult.Cols(colDef.qttAchat).Visible = Me.ucDateASel IsNot Nothing
        fgResult.Cols(colDef.pAchat).Visible = Me.ucDateASel IsNot Nothing
        fgResult.Cols(colDef.qttVte).Visible = Me.ucDateVSel IsNot Nothing
        fgResult.Cols(colDef.pVendu).Visible = Me.ucDateVSel IsNot Nothing
        fgResult.Cols(colDef.qttRestCom).Visible = Me.ucDateCom IsNot Nothing

        ' The third argument is the quantity column the totals are divided by, which follows the
        ' source that typeStat picks in the loops below.
        If typeStat = TypeStatEnum.statForAll Or typeStat = TypeStatEnum.statForVentes Then
            Me.AddAverageCol(colDef.pAchat, colDef.PAT, colDef.qttAchat)
            Me.AddAverageCol(colDef.pVendu, colDef.PVT, colDef.qttAchat)
        Else
            Me.AddAverageCol(colDef.pAchat, colDef.PAT, colDef.qttVte)
            Me.AddAverageCol(colDef.pVendu, colDef.PVT, colDef.qttVte)
        End If

        ' Coef needs both purchase and sales ranges; otherwise its column is hidden.
        If Me.ucDateVSel IsNot Nothing And Me.ucDateASel IsNot Nothing Then
            Me.AddAverageCol(colDef.marge, colDef.pVendu, colDef.pAchat)
        Else
            fgResult.Cols(colDef.marge).Visible = False
        End If
        Using dc As New dcStatsDataContext(slConnect.defs.gDBConfigMgr.cxString)
        With dc
            ' First throws if no article has this id, so idArt must exist.
            Dim dernierPA As Decimal = .Articles.Where(Function(a) a.id = Me.idArt).Select(Function(a) a.dernierPA).First
            Me.ucDetStatArt1.SetPA(dernierPA)

            ' Rows come only from this article's stock records joined to their store record; every
            ' later section fills these rows and never adds new ones.
            Dim myQuery = From s In .StockMags _
                          Join f In .FournMags On s.idMag Equals f.id _
                            Where s.idArt = Me.idArt _
                          Select f.id, f.raison_sociale, s.quantite
            For Each ss In myQuery
                Dim nr As C1.Win.C1FlexGrid.Row = Me.fgResult.Rows.Add
                nr.Item(colDef.idMag) = ss.id
                nr.Item(colDef.nomMagasin) = ss.raison_sociale
                nr.Item(colDef.stock) = ss.quantite
            Next

            ' ToDictionary throws on a repeated key, so this expects one stock record per store
            ' for the article; every grid row's store has an entry here because both come from the
            ' same stock records.
            Dim prix = (From s In .StockMags
                        Where s.idArt = Me.idArt _
                        Select s.idMag, s.prixVente).ToDictionary(Function(x) x.idMag, Function(y) y.prixVente)
            If Me.ucDateASel IsNot Nothing Then
                ' Testing below EndDate plus one day keeps every time on the end day. The group
                ' sums price times quantity, so dividing by qtt gives a quantity-weighted average.
                Dim qList = From s In .StatAchats Where s.idArt = Me.idArt _
                                And s.date >= Me.ucDateASel.StartDate() _
                                And s.date < Me.ucDateASel.EndDate.AddDays(1) _
                                Group s By idMag = s.idMag Into qtt = Sum(s.quantite), pa = Sum(s.prixAchat * s.quantite), _
                                pv = Sum(s.prixVente * s.quantite)
                Dim faList = _
                            qList.ToDictionary(Function(x) x.idMag, Function(y) New With {y.qtt, y.pa, y.pv})
                ' Row 0 is the header row, so data starts at 1; stores with no purchases in the
                ' range keep their cells empty.
                For i As Integer = 1 To Me.fgResult.Rows.Count - 1
                    Dim idMag As Integer = Me.fgResult(i, colDef.idMag)
                    If faList.ContainsKey(idMag) Then
                        With faList(idMag)
                            Me.fgResult(i, colDef.qttAchat) = .qtt
                            Me.fgResult(i, colDef.pVente) = prix(idMag)
                            If typeStat = TypeStatEnum.statForAll Or typeStat = TypeStatEnum.statForVentes Then
                                Me.fgResult(i, colDef.PAT) = .pa
                                Me.fgResult(i, colDef.PVT) = .pv
                                If .qtt <> 0 Then
                                    ' Example: qtt 4, pa 40 and pv 60 give P. Achat 10, P. Vendu
                                    ' 15 and Coef 1.5; a zero qtt or zero pa leaves the dependent
                                    ' cells empty instead of dividing by zero.
                                    Me.fgResult(i, colDef.pAchat) = .pa / .qtt
                                    Me.fgResult(i, colDef.pVendu) = .pv / .qtt
                                    If .pa <> 0 Then
                                        Me.fgResult(i, colDef.marge) = .pv / .pa
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next
            End If
            If Me.ucDateVSel IsNot Nothing Then
                ' Same grouping as the purchase block, over sales records and the sales range.
                Dim qList = From s In .StatVentes Where s.idArt = Me.idArt _
                                And s.date >= Me.ucDateVSel.StartDate() _
                                And s.date < Me.ucDateVSel.EndDate.AddDays(1) _
                                Group s By idMag = s.idMag Into qtt = Sum(s.quantite), pa = Sum(s.prixAchat * s.quantite), _
                                pv = Sum(s.prixVente * s.quantite)
                Dim faList = _
                            qList.ToDictionary(Function(x) x.idMag, Function(y) New With {y.qtt, y.pa, y.pv})
                For i As Integer = 1 To Me.fgResult.Rows.Count - 1
                    Dim idMag As Integer = Me.fgResult(i, colDef.idMag)
                    If faList.ContainsKey(idMag) Then
                        With faList(idMag)
                            Me.fgResult(i, colDef.qttVte) = .qtt
                            Me.fgResult(i, colDef.pVente) = prix(idMag)
                            ' Sales figures fill totals and averages only for the two types the
                            ' purchase block skips, so for any typeStat at most one block writes
                            ' these columns.
                            If typeStat = TypeStatEnum.statForAchats Or typeStat = TypeStatEnum.statForStock Then
                                Me.fgResult(i, colDef.PAT) = .pa
                                Me.fgResult(i, colDef.PVT) = .pv
                                If .qtt <> 0 Then
                                    Me.fgResult(i, colDef.pAchat) = .pa / .qtt
                                    Me.fgResult(i, colDef.pVendu) = .pv / .qtt
                                    If .pa <> 0 Then
                                        Me.fgResult(i, colDef.marge) = .pv / .pa
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next
            End If

            If Me.ucDateCom IsNot Nothing Then
                ' Sums the remaining quantity on this article's order lines by ordering store,
                ' keeping only orders to suppliers whose type is 1 and dated inside the order
                ' range.
                Dim qList = (From c In .Commandes Join lc In .LigneComs On c.id Equals lc.idCom
                    Join f In .FournMags On c.idFourn Equals f.id
                    Where f.type = 1 And lc.idArt = Me.idArt And c.dateCom >= Me.ucDateCom.StartDate And c.dateCom < Me.ucDateCom.EndDate.AddDays(1)
                    Group By idMag = c.idMag Into qttRest = Sum(lc.quantiteRest)).ToDictionary(Function(x) x.idMag, Function(y) y.qttRest)
                For i As Integer = 1 To Me.fgResult.Rows.Count - 1
                    Dim idMag As Integer = Me.fgResult(i, colDef.idMag)
                    If qList.ContainsKey(idMag) Then
                        Me.fgResult(i, colDef.qttRestCom) = qList(idMag)
                    End If
                Next
            End If

            Me.fgResult.AutoSizeCols()
            ' Returns the number of data rows, not counting the header row.
            Return Me.fgResult.Rows.Count - 1
        End With
        End Using
    End Function

    ''' <summary>
    ''' Values are grid column indexes and must follow the order of myColList; lastCol equals the
    ''' number of columns.
    ''' </summary>
    Enum colDef
        idMag = 0
        nomMagasin = 1
        qttVte = 2
        stock = 3
        qttRestCom = 4
        qttAchat = 5
        PVT = 6
        PAT = 7
        pVendu = 8
        pVente = 9
        pAchat = 10
        marge = 11
        lastCol = 12
    End Enum

    Private pat As Decimal = 0
    Private pvt As Decimal = 0

    ''' <summary>
    ''' Each date range adds a header line only when it was set, matching the columns FillGrid
    ''' shows.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        cp.AddText(String.Format("Code article: {0} / {1}", idArt, ean))
        cp.AddText(String.Format("Description: {0} - {1}", defs.gModInfo.ModelFullDesc, coul))
        cp.AddText(String.Format("Observation: {0}", observation))
        If Me.ucDateASel IsNot Nothing Then
            cp.AddText("Plage de date d'achat: " & Me.ucDateASel.StartDateStr() & " au " & Me.ucDateASel.EndDateStr())
        End If
        If Me.ucDateVSel IsNot Nothing Then
            cp.AddText("Plage de date de ventes: " & Me.ucDateVSel.StartDateStr() & " au " & Me.ucDateVSel.EndDateStr())
        End If
        If Me.ucDateCom IsNot Nothing Then
            cp.AddText("Plage de date des commandes: " & Me.ucDateCom.StartDateStr() & " au " & Me.ucDateCom.EndDateStr())
        End If
    End Sub

    ''' <summary>
    ''' One entry per colDef value, in the same order, so each index reaches the intended column.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From _
    {
        New cGridColDesc("idMag", cGridColDesc.gridColType.Link, 1),
        New cGridColDesc("Magasin"),
        New cGridColDesc("Q. Vente", cGridColDesc.gridColType.QttStock, 2),
        New cGridColDesc("Q. Stock", cGridColDesc.gridColType.QttStock, 2),
        New cGridColDesc("Q. Cmd.", cGridColDesc.gridColType.QttStock, 2),
        New cGridColDesc("Q. Achat", cGridColDesc.gridColType.QttStock, 2),
        New cGridColDesc("PVT", cGridColDesc.gridColType.Price, 3),
        New cGridColDesc("PAT", cGridColDesc.gridColType.Price, 3),
        New cGridColDesc("P. Vendu", cGridColDesc.gridColType.Price),
        New cGridColDesc("P. Vente", cGridColDesc.gridColType.Price),
        New cGridColDesc("P. Achat", cGridColDesc.gridColType.Price),
        New cGridColDesc("Coef", cGridColDesc.gridColType.Coution)
    }

End Class
