' Fills the result grid of the statistics search form from a data view in up to three passes.
' CreateResultGrid adds one grid row per record of the purchase or sales view and rebuilds
' _completeKeyList with each row's key. AppendResultGrid refills the view for the chosen statistic
' and copies its figures into the rows already in the grid, matched by key. AppendStockCols then
' queries stock for the keys in _completeKeyList and adds stock and weeks-of-sale columns, so it
' needs CreateResultGrid to have run first. In all three passes, chkNoCumul chooses article or
' model keys and chkDetailMag adds the store id to them.
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect
Imports Syvoza.slStock
Imports Syvoza.slTools
Imports C1.Win.C1List
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Syvoza.slStVt
Imports Syvoza.slBons

Partial Public Class frmStatRecherche
    Inherits slBaseGrid.frmBaseRech

#Region "Fetch data"


    ''' <summary>
    ''' Adds one row to fgResult per record read and returns the record count; it does not remove
    ''' rows already in the grid.
    ''' </summary>
    Private Function CreateResultGrid(stat As TypeStatEnum) As Integer

        Dim workingDv As String = GetWorkingDataView(stat)
        ' The sort is cleared before the view is switched and set again afterwards, so the order
        ' from GetSortOrder applies to the new view.
        dvRechStat.Sort = ""
        dvRechStat.TableViewName = workingDv
        dvRechStat.Sort = GetSortOrder()

        BeginDatabaseSearch()

        If stat = TypeStatEnum.eStatAchat Then
            SetStatusInfo("Recherche des statistiques achat.")
        Else
            SetStatusInfo("Recherche des statistiques de vente.")
        End If

        ' Clearing first leaves only this view's records in the dataset, unlike AppendResultGrid,
        ' which fills without clearing.
        DSRechStat.Clear()
        DSRechStat.Fill(workingDv)

        EndDatabaseSearch()

        If stat = TypeStatEnum.eStatAchat Then
            SetStatusInfo("Mise en place des statistiques achat.")
        Else
            SetStatusInfo("Mise en place des statistiques de vente.")
        End If

        ' Rebuilt here with one key per grid row, in grid order; AppendStockCols queries stock for
        ' exactly these keys.
        _completeKeyList.Clear()

        Dim dvr As C1.Data.C1DataRow
        Dim row As C1.Win.C1FlexGrid.Row
        Dim idMod As Integer

        Dim pa As Double
        Dim pv As Double

        For i As Integer = 0 To dvRechStat.Count - 1

            ' Fraction runs from 0 to just under 1; with no records the loop body never runs, so
            ' there is no division by zero.
            StepProgressBar(i / dvRechStat.Count)

            dvr = dvRechStat(i)

            row = fgResult.Rows.Add()

            idMod = CInt(dvr("idMod"))

            row(ColDef.IdMod) = idMod
            row(ColDef.Fourn) = dvr("fourn")
            row(ColDef.NomMod) = dvr("nomMod")
            row(ColDef.Cat) = dvr("cat")
            row(ColDef.Scat) = dvr("scat")
            row(ColDef.ObsMod) = dvr("obsMod")
            row(ColDef.RefMod) = dvr("refMod")
            row(ColDef.IdCat) = dvr("idCat")
            row(ColDef.IdFourn) = dvr("idFourn")

            ' Per-article rows get article columns and are keyed by idArt; otherwise rows are
            ' cumulated per model and keyed by idMod.
            If chkNoCumul.Checked Then
                row(ColDef.IdArt) = dvr("idArt")
                row(ColDef.CodeB_EAN) = dvr("codeB_EAN")
                row(ColDef.Couleur) = dvr("couleur")
                row(ColDef.Taille) = dvr("taille")
                row(ColDef.Longueur) = dvr("longueur")
                _completeKeyList.Add(CLng(dvr("idArt")))
            Else
                _completeKeyList.Add(CLng(dvr("idmod")))
            End If

            If chkDetailMag.Checked Then
                row(ColDef.NomMag) = dvr("nomMag")
                row(ColDef.IdMag) = dvr("idMag")
            End If


            pa = CDbl(dvr("pa"))
            pv = CDbl(dvr("pv"))
            If stat = TypeStatEnum.eStatAchat Then


                Dim qttGlobale As Decimal
                ' With returns excluded, the quantity is qtt alone and qttRetro gets its own
                ' column; otherwise both are summed, e.g. qtt 10 and qttRetro 2 give 12.
                If chkStatAExcludeRetro.Checked Then
                    qttGlobale = CDec(dvr("qtt"))
                    row(ColDef.QttRetroColResultat) = dvr("qttRetro")
                Else
                    qttGlobale = CDec(dvr("qtt")) + CDec(dvr("qttRetro"))
                End If


                ' Average purchase unit price is |pa / quantity|, e.g. pa 120 over 8 units gives
                ' 15; Abs keeps it positive when the totals are negative.
                If qttGlobale = 0 Then
                    row(ColDef.PuMoyPaCol) = 0
                Else
                    row(ColDef.PuMoyPaCol) = Math.Abs(pa / Convert.ToDouble(qttGlobale))
                End If

                ' Ratio of sale to purchase value, e.g. pv 300 and pa 120 give 2.5; 0 when pa is 0
                ' instead of dividing by zero.
                If pa = 0 Then
                    row(ColDef.TauxMargeCol) = 0
                Else
                    row(ColDef.TauxMargeCol) = pv / pa
                End If

                row(ColDef.PaTotCol) = pa
                row(ColDef.PvTotCol) = pv
                ' In this pass the current sale total receives the same pv as the sale total.
                row(ColDef.PvCourantTotCol) = pv
                row(ColDef.QttCol) = qttGlobale
                row(ColDef.PremEntCol) = dvr("prem")
                row(ColDef.DernEntCol) = dvr("dern")
                row(ColDef.LastQttRecueCol) = dvr("lastQttRecue")

            Else

                Dim qtt As Decimal

                qtt = CDec(dvr("qtt"))
                row(ColDef.QttNetCol) = qtt

                ' For unsold articles, pa and pv are used as unit prices and the totals are unit
                ' price times quantity, e.g. pa 4 and qtt 3 give 12.
                If chkArticlesNonVendus.Checked Then
                    row(ColDef.PuTtcMoyCol) = pv
                    row(ColDef.PuMoyPaCol) = pa
                    row(ColDef.PaTotCol) = pa * Convert.ToDouble(qtt)
                    row(ColDef.PaTotNetCol) = pa * Convert.ToDouble(qtt)
                    row(ColDef.PvTotCol) = pv * Convert.ToDouble(qtt)
                Else
                    ' Otherwise pa and pv are totals, and the unit averages divide them by qtt,
                    ' with 0 when qtt is 0.
                    If qtt = 0 Then
                        row(ColDef.PuTtcMoyCol) = 0
                        row(ColDef.PuMoyPaCol) = 0
                    Else
                        row(ColDef.PuTtcMoyCol) = Math.Abs(pv / Convert.ToDouble(qtt))
                        row(ColDef.PuMoyPaCol) = Math.Abs(pa / Convert.ToDouble(qtt))
                    End If


                    row(ColDef.PaTotCol) = pa
                    row(ColDef.PaTotNetCol) = pa
                    row(ColDef.PvTotCol) = pv
                End If


                If pa = 0 Then
                    row(ColDef.TauxMargeVteCol) = 0
                Else
                    row(ColDef.TauxMargeVteCol) = pv / pa
                End If

                If Not chkArticlesNonVendus.Checked Then
                    row(ColDef.PremVteCol) = dvr("prem")
                    row(ColDef.DernVteCol) = dvr("dern")

                    'rem pv = pv ttc
                    row(ColDef.PvHtTotCol) = pv / (1 + CDbl(dvr("tva")) / 100)
                    ' PvHtTotCol is pv divided by 1 + tva/100, e.g. pv 120 at tva 20 gives 100;
                    ' this column is that amount minus pa, e.g. 100 - 60 = 40.
                    row(ColDef.TvaTotCol) = CDbl(row(ColDef.PvHtTotCol)) - pa
                    Dim remise As Double = CDbl(dvr("remise"))
                    row(ColDef.RemiseTotCol) = remise

                    ' Discount share of the gross amount, e.g. remise 20 and pv 180 give 20 / 200
                    ' = 0.1; 0 when the sum is 0.
                    row(ColDef.PcRemiseCol) = If((pv + remise) = 0, 0, remise / (pv + remise))
                End If


                ' Records with model id 0 have their totals kept in _pvtDivers and _patDivers;
                ' when several such records exist, the last one read is kept.
                If idMod = 0 Then
                    _pvtDivers = pv
                    _patDivers = pa
                End If

            End If


            ' Criteria are loaded only when their column is visible, and each model is looked up
            ' once and then served from _hashModCrit.
            If (fgResult.Cols(ColDef.CritMod).Visible) Then
                If Not _hashModCrit.ContainsKey(idMod) Then
                    _hashModCrit(idMod) = slCommun.Utils.GetModCrit(idMod)
                End If
                row(ColDef.CritMod) = _hashModCrit(idMod)
            End If

        Next
        Return dvRechStat.Count

    End Function


    ''' <summary>
    ''' Refills the view without clearing the dataset, then looks up each existing grid row by key
    ''' and overwrites its figures; records with no grid row are not added.
    ''' </summary>
    Private Sub AppendResultGrid(stat As TypeStatEnum)

        Dim dvr As C1.Data.C1DataRow
        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer
        Dim idMod As Integer
        Dim idArt As Integer
        Dim idMag As Integer
        Dim pa As Double
        Dim pv As Double
        Dim key() As Object = {0, 0}
        Dim rowIndex As Integer
        Dim workingDv As String = GetWorkingDataView(stat)

        dvRechStat.TableViewName = workingDv


        BeginDatabaseSearch()

        If stat = TypeStatEnum.eStatAchat Then
            SetStatusInfo("Recherche des statistiques achat.")
        Else
            SetStatusInfo("Recherche des statistiques de vente.")
        End If
        ' Without a Clear, records from the previous fill stay in the dataset alongside the new
        ' ones.
        DSRechStat.Fill(workingDv)
        EndDatabaseSearch()

        If stat = TypeStatEnum.eStatAchat Then
            SetStatusInfo("Mise en place des statistiques achat.")
        Else
            SetStatusInfo("Mise en place des statistiques de vente.")
        End If
        ' Starts after the fixed header rows; the progress fraction divides by the index of the
        ' last row.
        For i = fixedRows To fgResult.Rows.Count - 1

            StepProgressBar(i / (fgResult.Rows.Count - 1))

            row = fgResult.Rows(i)

            ' The key matches how rows were built: article or model id, paired with the store id
            ' when detail per store is on.
            If chkDetailMag.Checked Then
                If chkNoCumul.Checked Then
                    idArt = CInt(row(ColDef.IdArt))
                    idMag = CInt(row(ColDef.IdMag))
                    key = New Object() {idArt, idMag}
                    rowIndex = dvRechStat.Find(key)
                Else
                    idMod = CInt(row(ColDef.IdMod))
                    idMag = CInt(row(ColDef.IdMag))
                    key = New Object() {idMod, idMag}
                    rowIndex = dvRechStat.Find(key)
                End If
            Else
                If chkNoCumul.Checked Then
                    idArt = CInt(row(ColDef.IdArt))
                    rowIndex = dvRechStat.Find(idArt)
                Else
                    idMod = CInt(row(ColDef.IdMod))
                    rowIndex = dvRechStat.Find(idMod)
                End If
            End If

            ' With no matching record, this statistic's columns are emptied so they show no
            ' figures for this row.
            If rowIndex < 0 Then
                If stat = TypeStatEnum.eStatAchat Then
                    row(ColDef.PuMoyPaCol) = Nothing
                    row(ColDef.PaTotCol) = Nothing
                    row(ColDef.QttCol) = Nothing
                    row(ColDef.TauxMargeCol) = Nothing
                    row(ColDef.PremEntCol) = Nothing
                    row(ColDef.DernEntCol) = Nothing
                Else
                    row(ColDef.PuTtcMoyCol) = Nothing
                    row(ColDef.PvTotCol) = Nothing
                    row(ColDef.QttNetCol) = Nothing
                    row(ColDef.TauxMargeVteCol) = Nothing
                    row(ColDef.PremVteCol) = Nothing
                    row(ColDef.DernVteCol) = Nothing
                End If

                ' The variation column is emptied for either statistic, since it depends on both
                ' quantities.
                row(ColDef.VarPaCol) = Nothing

            Else

                dvr = dvRechStat(rowIndex)

                pv = CDbl(dvr("pv"))
                pa = CDbl(dvr("pa"))

                If stat = TypeStatEnum.eStatAchat Then
                    Dim qttGlobale As Decimal

                    If chkStatAExcludeRetro.Checked Then
                        qttGlobale = CDec(dvr("qtt"))

                        row(ColDef.QttRetroColResultat) = dvr("qttRetro")
                    Else
                        qttGlobale = CDec(dvr("qtt")) + CDec(dvr("qttRetro"))
                    End If


                    If qttGlobale = 0 Then
                        row(ColDef.PuMoyPaCol) = 0
                    Else
                        row(ColDef.PuMoyPaCol) = Math.Abs(pa / Convert.ToDouble(qttGlobale))
                    End If

                    If pa = 0 Then
                        row(ColDef.TauxMargeCol) = 0
                    Else
                        row(ColDef.TauxMargeCol) = pv / pa
                    End If

                    row(ColDef.PaTotCol) = pa
                    row(ColDef.PvCourantTotCol) = pv
                    row(ColDef.QttCol) = qttGlobale

                    row(ColDef.PremEntCol) = dvr("prem")
                    row(ColDef.DernEntCol) = dvr("dern")
                    row(ColDef.LastQttRecueCol) = dvr("lastQttRecue")
                Else

                    ' Unlike CreateResultGrid, this sales branch leaves PuMoyPaCol and PaTotCol
                    ' untouched and only writes the net purchase total.
                    Dim remise As Double = CDbl(dvr("remise"))
                    Dim qtt As Decimal

                    qtt = CDec(dvr("qtt"))
                    If qtt = 0 Then
                        row(ColDef.PuTtcMoyCol) = 0
                    Else
                        row(ColDef.PuTtcMoyCol) = Math.Abs(pv / Convert.ToDouble(qtt))
                    End If

                    If pa = 0 Then
                        row(ColDef.TauxMargeVteCol) = 0
                    Else
                        row(ColDef.TauxMargeVteCol) = pv / pa
                    End If

                    row(ColDef.PvTotCol) = pv
                    row(ColDef.PaTotNetCol) = pa
                    row(ColDef.QttNetCol) = qtt
                    row(ColDef.PremVteCol) = dvr("prem")
                    row(ColDef.DernVteCol) = dvr("dern")

                    'rem pv = pv ttc
                    row(ColDef.PvHtTotCol) = pv / (1 + CDbl(dvr("tva")) / 100)
                    row(ColDef.TvaTotCol) = CDbl(row(ColDef.PvHtTotCol)) - pa
                    row(ColDef.RemiseTotCol) = remise

                    row(ColDef.PcRemiseCol) = If((pv + remise) = 0, 0, remise / (pv + remise))
                End If


                ' Ratio of net quantity sold to quantity bought, e.g. 30 / 40 gives 0.75. Both
                ' values are read back from the row, so one may have been written by an earlier
                ' pass. The ratio is left empty when the bought quantity is 0.
                If CDec(row(ColDef.QttCol)) = 0 Then
                    row(ColDef.VarPaCol) = Nothing
                Else
                    row(ColDef.VarPaCol) = CDec(row(ColDef.QttNetCol)) / CDec(row(ColDef.QttCol))
                End If

            End If

        Next
    End Sub


#End Region

#Region "stock"

    ''' <summary>
    ''' Does nothing when the grid has only its fixed header rows.
    ''' </summary>
    Private Sub AppendStockCols()
        If fgResult.Rows.Count <= fixedRows Then Return
        Dim dbResult As New List(Of StockResult)
        ' Stock is restricted to the stores currently selected in the shared store selector.
        Dim magKeyList As List(Of Integer) = slCommun.defs.gMagSelector.SelectedElemListOfInt
        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer
        Dim istal As StockResult
        Dim nbrSem As Integer


        ' query is made by chunk of 500
        Dim part As Integer = 0
        ' Keys are sent in chunks of this size, e.g. 1200 keys give queries of 500, 500 and 200.
        Dim s As Integer = 500


        SetStatusInfo("Récupération des stocks")
        Using db As New dcStatsDataContext(slConnect.defs.gDBConfigMgr.cxString)
            While part < _completeKeyList.Count
                ' Equals part / count, the share of keys already queried.
                StepProgressBar(((part / s) / (_completeKeyList.Count / s)))
                Dim subList As List(Of Long) = _completeKeyList.Skip(part).Take(s).ToList
                dbResult.AddRange(AppendStockColPart(subList, magKeyList, db))
                part += s
            End While
        End Using

        Dim keyColIndex As Integer = CInt(IIf(chkNoCumul.Checked, ColDef.IdArt, ColDef.IdMod))

        SetStatusInfo("Intégration des stocks")
        For i = fixedRows To fgResult.Rows.Count - 1

            StepProgressBar(i / (fgResult.Rows.Count - 1))

            row = fgResult.Rows(i)

            If chkDetailMag.Checked Then
                If chkNoCumul.Checked Then


                    ' FirstOrDefault scans the whole result for each grid row and takes the first
                    ' entry matching id and store.
                    istal = dbResult.FirstOrDefault(Function(x) x.id = CInt(row(ColDef.IdArt)) _
                                                            AndAlso x.idMag = CInt(row(ColDef.IdMag)))
                Else
                    istal = dbResult.FirstOrDefault(Function(x) x.id = CInt(row(ColDef.IdMod)) _
                                                            AndAlso x.idMag = CInt(row(ColDef.IdMag)))
                End If
            Else
                If chkNoCumul.Checked Then

                    istal = dbResult.FirstOrDefault(Function(x) x.id = CInt(row(ColDef.IdArt)))

                Else
                    istal = dbResult.FirstOrDefault(Function(x) x.id = CInt(row(ColDef.IdMod)))
                End If

            End If
            ' Rows with no stock entry keep whatever their stock cells already held.
            If istal IsNot Nothing Then

                row(ColDef.StockColResultat) = istal.qtt
                row(ColDef.PatStockCol) = istal.pat
                ' Average sale value per unit in stock, pvt / qtt passed through CMoney, and 0
                ' when stock quantity is 0.
                row(ColDef.PvhStockCol) = If(istal.qtt = 0, 0D, slCommun.CV.CMoney(istal.pvt / istal.qtt))
            End If
        Next


        ' Weeks of cover is stock divided by average weekly sales, e.g. stock 20 with 40 sold over
        ' 8 weeks gives 20 / 5 = 4. It is computed only for sales statistics with a non-zero week
        ' count, and is 0 when nothing was sold or stock is 0 or below.
        nbrSem = ucDateVSel.NbrSem
        If _typeStat <> TypeStatEnum.eStatAchat AndAlso nbrSem <> 0 Then
            SetStatusInfo("Intégration du nombre de semaines de vente")
            For i = fixedRows To fgResult.Rows.Count - 1

                If CInt(fgResult(i, ColDef.QttNetCol)) = 0 OrElse CInt(fgResult(i, ColDef.StockColResultat)) <= 0 Then

                    fgResult(i, ColDef.NbrSemCol) = 0
                Else
                    fgResult(i, ColDef.NbrSemCol) = (CInt(fgResult(i, ColDef.StockColResultat)) / (CInt(fgResult(i, ColDef.QttNetCol)) / nbrSem))
                End If

            Next

        End If

    End Sub

#End Region

End Class
