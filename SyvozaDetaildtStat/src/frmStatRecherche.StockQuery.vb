' Builds stock totals for the statistics search from the StockMags rows joined to FournMags and
' restricted to the chosen stores. Each group gets its quantity, its purchase value (quantity
' times average purchase price) and its sale value (quantity times sale price). Two check boxes
' shape the result. chkNoCumul picks the grouping key: the article itself, or the model through
' Articles. chkDetailMag adds the store to that key. _typeStat only accepts or rejects the
' request.
Imports Syvoza.slCommun

Partial Public Class frmStatRecherche
	Inherits Syvoza.slBaseGrid.frmBaseRech

	''' <summary>
	''' keyList holds article ids when chkNoCumul is checked and model ids otherwise. An empty
	''' keyList or magList matches no rows and gives an empty list.
	''' </summary>
	Private Function AppendStockColPart(ByVal keyList As List(Of Long), ByVal magList As List(Of Integer), ByVal db As dcStatsDataContext) As List(Of StockResult)
		Dim res As List(Of StockResult)

		' In this branch each result row's id is an article id (s.idArt), so stock is not rolled
		' up to models.
		If chkNoCumul.Checked Then
			Select Case _typeStat
				Case defs.TypeStatEnum.Marqu, defs.TypeStatEnum.SsFamille
					' With the store detail, an article stocked in three stores yields three rows.
					' Without it, those rows merge into one and idMag keeps its default value.
					If chkDetailMag.Checked = True Then
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Where magList.Contains(s.idMag) And keyList.Contains(s.idArt)
							   Group By s.idArt, s.idMag Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idArt,
															.idMag = idMag,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					Else
						' Example: article 5 has quantity 2 at average price 10 in one store and
						' quantity 3 at 12 in another. The row for it has qtt = 5 and pat = 2×10 +
						' 3×12 = 56.
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Where magList.Contains(s.idMag) And keyList.Contains(s.idArt)
							   Group By s.idArt Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idArt,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					End If

				Case defs.TypeStatEnum.Modele, defs.TypeStatEnum.Serie
					If chkDetailMag.Checked = True Then
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Where magList.Contains(s.idMag) And keyList.Contains(s.idArt)
							   Group By s.idArt, s.idMag Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idArt,
															.idMag = idMag,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					Else
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Where magList.Contains(s.idMag) And keyList.Contains(s.idArt)
							   Group By s.idArt Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idArt,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					End If

				' Any other statistic type raises an error instead of returning stock.
				Case Else
					Throw New NotImplementedException
			End Select

		Else
			' In this branch stock is rolled up to the model. The Articles join maps each stock
			' row to a.idMod, and keyList is matched against model ids.
			Select Case _typeStat
				Case defs.TypeStatEnum.Marqu, defs.TypeStatEnum.SsFamille
					If chkDetailMag.Checked = True Then
						' Each row is one model in one store, summed over every article of that
						' model stocked there.
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Join a In db.Articles On s.idArt Equals a.id
							   Where magList.Contains(s.idMag) And keyList.Contains(a.idMod)
							   Group By a.idMod, s.idMag Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idMod,
															.idMag = idMag,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					Else
						' Each row totals a model across all selected stores, and idMag is left
						' unset.
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Join a In db.Articles On s.idArt Equals a.id
							   Where magList.Contains(s.idMag) And keyList.Contains(a.idMod)
							   Group By a.idMod Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idMod,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					End If

				Case defs.TypeStatEnum.Modele, defs.TypeStatEnum.Serie
					If chkDetailMag.Checked = True Then
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Join a In db.Articles On s.idArt Equals a.id
							   Where magList.Contains(s.idMag) And keyList.Contains(a.idMod)
							   Group By a.idMod, s.idMag Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idMod,
															.idMag = idMag,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					Else
						res = (From s In db.StockMags
							   Join m In db.FournMags On s.idMag Equals m.id
							   Join a In db.Articles On s.idArt Equals a.id
							   Where magList.Contains(s.idMag) And keyList.Contains(a.idMod)
							   Group By a.idMod Into qtt = Sum(s.quantite), pat = Sum(s.quantite * s.prixAchatMoy), pvt = Sum(s.quantite * s.prixVente)
							   Select New StockResult With {.id = idMod,
															.qtt = qtt,
															.pat = pat,
															.pvt = pvt}).ToList()
					End If

				Case Else
					Throw New NotImplementedException
			End Select
		End If

		' The list holds one StockResult per group.
		Return res
	End Function

End Class
