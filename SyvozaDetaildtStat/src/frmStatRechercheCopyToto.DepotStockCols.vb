' Fills the per-depot stock columns of the result grid, then a derived ratio column. Stock is
' summed for each depot in _entrepots, but only for articles that appear in the selected stores'
' purchase or sales statistics for the chosen period. When cumulation applies, the sum is per
' model instead of per article, and the statistics type decides whether purchases or sales are
' used. Each grid data row is matched on its key column, and after the context closes a
' week-scaled ratio of two grid columns goes into column 41.
Imports Syvoza.slStVt.ReglesStVt
Imports Syvoza.slConnect.defs
Imports Syvoza.Detail.dtStat.EStats
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports Syvoza.slStock.ReglesStock
Imports Syvoza.slBons.Reglebons

Partial Public Class frmStatRechercheCopyToto
    Inherits frmBaseRech

    ' ----------------------------------------------------------------------------------------------------------
    ' Ajout les colonnes des stock depots
    ' ----------------------------------------------------------------------------------------------------------
    Private Sub AppendStockDepotCols()
        Dim i As Integer
        ' When the grid holds only its fixed rows, nothing is queried or written.
        If fgResult.Rows.Count > fixedRows Then
            ' These store ids only decide which purchase or sales lines qualify an item; stock
            ' itself is read only for depot ids in _entrepots.
            Dim entreIdList = gMagSelector.SelectedElemListOfInt

            Me.SetStatusInfo("Récupération des stocks depots")
            Using ctx As New dcStatsDataContext(gDBConfigMgr.cxString)
                ' Value in seconds: 10 * 60 = 600, so the nested queries may run up to ten
                ' minutes.
                ctx.CommandTimeout = 10 * 60 ' on passe a 10 min au lieu de 30sec 
                StepProgressBar(0)
                Dim sr As List(Of StockDepotResult)
                Dim traceStep As Integer
                ' Checked groups per article and unchecked groups per model through the article
                ' table. traceStep is the grid column holding the matching key: 0 for the article
                ' id, 54 for the model id.
                If chkNoCumul.Checked Then
                    traceStep = 0
                    Select Case _typeStat
                        Case defs.TypeStatEnum.Valeur, defs.TypeStatEnum.Quantité
                            ' The end date gets one day added and is compared with <, so its whole
                            ' last day counts; an end date on the 31st keeps lines dated before
                            ' midnight of the next day.
                            sr = (From s In ctx.StockMags
                                  Join m In ctx.FournMags On s.idMag Equals m.id
                                  Where _entrepots.Keys.ToList.Contains(s.idMag) And
                                        (From a In ctx.StatAchats
                                         Join m2 In ctx.FournMags On a.idMag Equals m2.id
                                         Where entreIdList.Contains(a.idMag) And
                                               a.date >= ucDateASel.StartDate And
                                               a.date < ucDateASel.EndDate.AddDays(1)
                                         Select a.idArt).Contains(s.idArt)
                                  Group By s.idArt, s.idMag Into qtt = Sum(s.quantite)
                                  Select New StockDepotResult With {.idMag = idMag,
                                                                    .id = idArt,
                                                                    .qtt = qtt}).ToList
                        ' The actualised-price types qualify items by sales in the sales date
                        ' range instead of purchases.
                        Case defs.TypeStatEnum.Valeur_Prix_Actualisé, defs.TypeStatEnum.Quantité_Prix_Actualisé
                            sr = (From s In ctx.StockMags
                                  Join m In ctx.FournMags On s.idMag Equals m.id
                                  Where _entrepots.Keys.ToList.Contains(s.idMag) And
                                        (From v In ctx.StatVentes
                                         Join m2 In ctx.FournMags On v.idMag Equals m2.id
                                         Where entreIdList.Contains(v.idMag) And
                                               v.date >= ucDateVSel.StartDate And
                                               v.date < ucDateVSel.EndDate.AddDays(1)
                                         Select v.idArt).Contains(s.idArt)
                                  Group By s.idArt, s.idMag Into qtt = Sum(s.quantite)
                                  Select New StockDepotResult With {.idMag = idMag,
                                                                    .id = idArt,
                                                                    .qtt = qtt}).ToList
                        ' Every other type throws, so sr is always assigned before the grid loop
                        ' reads it.
                        Case Else
                            Throw New NotImplementedException
                    End Select
                Else
                    traceStep = 54
                    Select Case _typeStat
                        Case defs.TypeStatEnum.Valeur, defs.TypeStatEnum.Quantité
                            ' Summing on idMod merges all articles of one model held in a depot
                            ' into a single quantity.
                            sr = (From s In ctx.StockMags
                                  Join m In ctx.FournMags On s.idMag Equals m.id
                                  Join a In ctx.Articles On s.idArt Equals a.id
                                  Where _entrepots.Keys.ToList.Contains(s.idMag) And
                                        (From v In ctx.StatAchats
                                         Join m2 In ctx.FournMags On v.idMag Equals m2.id
                                         Where entreIdList.Contains(v.idMag) And
                                               v.date >= ucDateASel.StartDate And
                                               v.date < ucDateASel.EndDate.AddDays(1)
                                         Select v.idMod).Contains(a.idMod)
                                  Group By a.idMod, s.idMag Into qtt = Sum(s.quantite)
                                  Select New StockDepotResult With {.idMag = idMag,
                                                                    .id = idMod,
                                                                    .qtt = qtt}).ToList

                        Case defs.TypeStatEnum.Valeur_Prix_Actualisé, defs.TypeStatEnum.Quantité_Prix_Actualisé
                            sr = (From s In ctx.StockMags
                                  Join m In ctx.FournMags On s.idMag Equals m.id
                                  Join a In ctx.Articles On s.idArt Equals a.id
                                  Where _entrepots.Keys.ToList.Contains(s.idMag) And
                                        (From v In ctx.StatVentes
                                         Join m2 In ctx.FournMags On v.idMag Equals m2.id
                                         Where entreIdList.Contains(v.idMag) And
                                               v.date >= ucDateVSel.StartDate And
                                               v.date < ucDateVSel.EndDate.AddDays(1)
                                         Select v.idMod).Contains(a.idMod)
                                  Group By a.idMod, s.idMag Into qtt = Sum(s.quantite)
                                  Select New StockDepotResult With {.idMag = idMag,
                                                                    .id = idMod,
                                                                    .qtt = qtt}).ToList
                        Case Else
                            Throw New NotImplementedException
                    End Select
                End If

                For i = fixedRows To fgResult.Rows.Count - 1
                    ' Division is floating point: with fixedRows 1 and 11 rows, the bar goes from
                    ' 0.1 at row 1 to 1.0 at row 10.
                    StepProgressBar(i / (fgResult.Rows.Count - 1))
                    Dim row = fgResult.Rows(i)
                    Dim keyIdArt = row(traceStep)
                    Dim r3 = sr.Where(Function(w) w.id = keyIdArt).ToList
                    ' A nonzero count is true; rows without any match keep whatever their depot
                    ' cells already held.
                    If r3.Count Then
                        Dim ind = 0
                        ' One column per depot from column 27, in the enumeration order of
                        ' _entrepots.Keys: the first key writes column 27, the second 28. A depot
                        ' with no match gets 0.
                        For Each mag In _entrepots.Keys
                            row(27 + ind) = r3.Where(Function(x) x.idMag = mag).Sum(Function(x) x.qtt)
                            ind += 1
                        Next
                    End If
                Next

            End Using
            ' Only grid cells are read from here on, so the context is already disposed; the week
            ' count comes from the sales date selector.
            Dim nbsem = ucDateVSel.NbrSem
            ' Skipped for Quantité, and when the week count is zero, which also prevents dividing
            ' by zero.
            If _typeStat <> defs.TypeStatEnum.Quantité AndAlso nbsem Then
                For i = fixedRows To fgResult.Rows.Count - 1
                    ' CInt rounds fractional cells first; a zero in column 24 or a non-positive
                    ' column 25 yields 0.
                    If CInt(fgResult(i, 24)) = 0 OrElse CInt(fgResult(i, 25)) <= 0 Then
                        fgResult(i, 41) = 0
                    Else
                        ' Column 25 over the weekly average of column 24: 120 over 4 weeks is 30
                        ' per week, so 60 in column 25 gives 2.
                        fgResult(i, 41) = CInt(fgResult(i, 25)) / (CInt(fgResult(i, 24)) / nbsem)
                    End If
                Next
            End If

        End If
    End Sub

End Class
