' Fills the stock-related columns of the result grid once it holds data rows. It queries the stock
' table through the statistics data context, keeping only the selected stores. Stock is summed per
' article, or per model when cumulation is on, and only for items that appear in the purchase or
' sales statistics of the chosen date range. Each grid row is matched to its aggregate through an
' id column and receives its quantity, stock value, unit sale price and last purchase price. A
' final pass derives column 41 from the stock and column 24 over the number of weeks in the sales
' date range.
Imports Syvoza.SLMath
Imports Syvoza.slTools.Str
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs.U
Imports Syvoza.slCommun.defs.CV
Imports Syvoza.slCommun.defs.CM
Imports Syvoza.slConnect
Imports Syvoza.Detail.dtStat.EStats

Partial Public Class frmStatRechercheCopyToto
  Inherits Syvoza.slBaseGrid.frmBaseRech

  Private Sub AppendStockCols()
    Dim i As Integer
    ' Runs only when there are data rows below the fixed header rows; otherwise nothing is queried
    ' and no column changes.
    If fgResult.Rows.Count > fixedRows Then
      SetStatusInfo("Récupération des stocks")
      Dim NbrSem As Integer
      Using dtx As New dcStatsDataContext(gDBConfigMgr.cxString)
        With dtx
          Dim idMags As List(Of Integer)
          Dim nbrSemStock As Integer
          ' Allows up to 600 seconds for the grouped queries, each of which embeds a subquery on
          ' the statistics table.
          .CommandTimeout = 600

          ' Store ids from the shared store selector; both the stock rows and the statistic rows
          ' are restricted to this list.
          idMags = gMagSelector.SelectedElemListOfInt
          StepProgressBar(0)

          Dim StockList As List(Of StockResult)
          ' "No cumul" groups stock by article id and matches it against grid column 0; otherwise
          ' stock is grouped by model id and matched against column 54.
          If chkNoCumul.Checked Then
            nbrSemStock = 0
            'noCumul
            Select Case _typeStat
              Case TypeStatEnum.AchatMag, TypeStatEnum.AchatMouv

                ' Keeps stock lines only for articles bought in the selected stores within the
                ' purchase date range. The end bound is EndDate plus one day with a strict
                ' less-than, so the whole last day counts whatever its time part. The FournMags
                ' joins add no columns; they only drop rows whose store has no entry there.
                StockList = (From s In .StockMags
                             Join m In .FournMags On s.idMag Equals m.id
                             Join art In .Articles On s.idArt Equals art.id
                             Where idMags.Contains(s.idMag) And
                                   (From a In .StatAchats
                                    Join m2 In .FournMags On a.idMag Equals m2.id
                                    Where idMags.Contains(a.idMag) And
                                      a.date >= ucDateASel.StartDate And
                                      a.date < ucDateASel.EndDate.AddDays(1)
                                    Select a.idArt
                                   ).Contains(s.idArt)
                             Group By idArt = s.idArt
                             Into qtt = Sum(s.quantite),
                                  pat = Sum(s.quantite * s.prixAchatMoy),
                                  pvt = Sum(s.quantite * s.prixVente),
                                  pvu = Average(s.prixVente),
                                  dernierPA = Average(art.dernierPA)
                             Select New StockResult With _
                              {.id = idArt,
                               .qtt = qtt,
                               .pat = pat,
                               .pvt = pvt,
                               .pvu = pvu,
                               .dernierPA = dernierPA}).ToList
              ' Same aggregation as the purchase case, but the article must appear in the sales
              ' statistics of the sales date range.
              Case TypeStatEnum.VenteMag, TypeStatEnum.VenteMouv
                StockList = (From s In .StockMags
                             Join m In .FournMags On s.idMag Equals m.id
                             Join art In .Articles On s.idArt Equals art.id
                             Where idMags.Contains(s.idMag) And
                             (From v In .StatVentes
                              Join m2 In .FournMags On v.idMag Equals m2.id
                              Where idMags.Contains(v.idMag) And
                                v.date >= ucDateVSel.StartDate And
                                v.date < ucDateVSel.EndDate.AddDays(1)
                              Select v.idArt).Contains(s.idArt)
                             Group By idArt = s.idArt
                             Into qtt = Sum(s.quantite),
                                  pat = Sum(s.quantite * s.prixAchatMoy),
                                  pvt = Sum(s.quantite * s.prixVente),
                                  pvu = Average(s.prixVente),
                                  dernierPA = Average(art.dernierPA)
                             Select New StockResult With _
                              {.id = idArt,
                               .qtt = qtt,
                               .pat = pat,
                               .pvt = pvt,
                               .pvu = pvu,
                               .dernierPA = dernierPA}).ToList
              ' Any other statistic type has no stock query and aborts here.
              Case Else
                Throw New NotImplementedException
            End Select
          Else
            nbrSemStock = 54
            Select Case _typeStat
              Case TypeStatEnum.AchatMag, TypeStatEnum.AchatMouv
                ' The article table supplies the model, so all articles of one model sum into a
                ' single StockResult. A model qualifies if any of its articles appears in the
                ' purchase statistics of the period. dernierPA is averaged over joined rows, so an
                ' article stocked in several stores counts once per store.
                StockList = (From s In .StockMags
                             Join m In .FournMags On s.idMag Equals m.id
                             Join a In .Articles On s.idArt Equals a.id
                             Where idMags.Contains(s.idMag) And
                                   (From sa In .StatAchats
                                    Join m2 In .FournMags On sa.idMag Equals m2.id
                                    Where idMags.Contains(sa.idMag) And
                                      sa.date >= ucDateASel.StartDate And
                                      sa.date < ucDateASel.EndDate.AddDays(1)
                                    Select sa.idMod
                                   ).Contains(a.idMod)
                             Group By idMod = a.idMod
                             Into qtt = Sum(s.quantite),
                                  pat = Sum(s.quantite * s.prixAchatMoy),
                                  pvt = Sum(s.quantite * s.prixVente),
                                  pvu = Average(s.prixVente),
                                  dernierPA = Average(a.dernierPA)
                             Select New StockResult With _
                              {.id = idMod,
                               .qtt = qtt,
                               .pat = pat,
                               .pvt = pvt,
                               .pvu = pvu,
                               .dernierPA = dernierPA}).ToList

              ' Model-level grouping, filtered by the sales statistics over the sales date range.
              Case TypeStatEnum.VenteMag, TypeStatEnum.VenteMouv
                StockList = (From s In .StockMags
                             Join m In .FournMags On s.idMag Equals m.id
                             Join a In .Articles On s.idArt Equals a.id
                             Where idMags.Contains(s.idMag) And
                             (From v In .StatVentes
                              Join m2 In .FournMags On v.idMag Equals m2.id
                              Where idMags.Contains(v.idMag) And
                                v.date >= ucDateVSel.StartDate And
                                v.date < ucDateVSel.EndDate.AddDays(1)
                              Select v.idMod).Contains(a.idMod)
                             Group By idMod = a.idMod
                             Into qtt = Sum(s.quantite),
                                  pat = Sum(s.quantite * s.prixAchatMoy),
                                  pvt = Sum(s.quantite * s.prixVente),
                                  pvu = Average(s.prixVente),
                                  dernierPA = Average(a.dernierPA)
                             Select New StockResult With _
                              {.id = idMod,
                               .qtt = qtt,
                               .pat = pat,
                               .pvt = pvt,
                               .pvu = pvu,
                               .dernierPA = dernierPA}).ToList

              Case Else
                Throw New NotImplementedException
            End Select
          End If
          For i = fixedRows To fgResult.Rows.Count - 1
            ' Fraction from 0 to 1 for the progress bar; the last row gives 1.
            StepProgressBar(i / (fgResult.Rows.Count - 1))
            With fgResult.Rows(i)
              ' Each StockResult id is an article id or a model id, depending on the grouping
              ' chosen above. It is matched against column nbrSemStock (0 or 54), which holds the
              ' same kind of id.
              Dim thisRS = StockList.FirstOrDefault(Function(ss) ss.id = fgResult(i, nbrSemStock))
              ' An article without a stock row in the selected stores keeps its stock cells empty.
              If thisRS Is Nothing Then Continue For
              ' Columns 25, 45, 13 and 50 receive the total quantity, the stock value at average
              ' purchase price, the unit sale price and the averaged last purchase price.
              .Item(25) = thisRS.qtt
              .Item(45) = thisRS.pat
              ' The sale price is weighted by quantity as pvt / qtt. For example, 3 units at 10
              ' and 1 at 14 give 44 / 4 = 11. When the summed quantity is 0, the division is
              ' avoided and the plain average of sale prices is used.
              If thisRS.qtt = 0 Then
                .Item(13) = CDbl(thisRS.pvu)
              Else
                .Item(13) = CV.CMoney(thisRS.pvt / thisRS.qtt)
              End If
              .Item(50) = thisRS.dernierPA
            End With
          Next
        End With
      End Using
      ' The week count is read from the sales date selector in every mode, including AchatMouv.
      NbrSem = ucDateVSel.NbrSem

      ' NbrSem acts as a Boolean here: a week count of zero skips the pass, which would otherwise
      ' divide by zero. AchatMag rows never get column 41.
      If _typeStat <> TypeStatEnum.AchatMag AndAlso NbrSem Then
        For i = fixedRows To fgResult.Rows.Count - 1
          ' CInt of column 24 is tested as a Boolean, so the ratio is computed only when column 24
          ' is non-zero and the stock in column 25 is positive; every other row gets 0.
          If Not (CInt(fgResult(i, 24)) AndAlso CInt(fgResult(i, 25)) > 0) Then
            fgResult(i, 41) = 0
          Else
            ' Stock divided by column 24's weekly average; the / operator yields a Double. For
            ' example, column 24 = 20 over 4 weeks is 5 per week, and a stock of 30 gives 6.
            fgResult(i, 41) = CInt(fgResult(i, 25)) / (CInt(fgResult(i, 24)) / NbrSem)
          End If
        Next
      End If
    End If
  End Sub

End Class
