' Fills the result grid of the sales-evolution form with per-period figures for each selected
' store or client. FillGridElem prepares the grid, then for each of two or three periods queries
' statistics inside that period's date bounds, grouped by element id. It writes totals and ratios
' into period-offset columns of every data row, adds objective figures in store mode, and finally
' passes each row to ComputeEvolutions. Rows are matched to query results through the id held in
' column 0, so this column layout must agree with PrepareGridElem and ComputeEvolutions.
Imports Syvoza.Detail.dtStat.EStats
Imports Syvoza.slBase.Const
Imports Syvoza.slBase.slBaseFunc
Imports Syvoza.Detail.dtStat.StatsPub
Imports Syvoza.Detail.dtStat.dtStatPub
Imports Syvoza.slConnect.defs

Partial Public Class frmVentesEvolutionBase
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'ff: [2013-10-03] frmElevenEleven: evolution ventes ttc, marge, nb factures, nbr pieces par facture // evolution ventes par produit et par client
    'ff: [2013-10-23] frmElevenEleven: bug non calcul de Prix de vente moyen
    'ff: [2016-01-08] frmElevenEleven: ajout de la col CA ht et code couleurs sur les %
    'ff: [2016-11-10] frmElevenEleven: ajout nombre de passage et nombre de pieces par passage

    Protected Function FillGridElem() As Integer
        MyBase.BeginDatabaseSearch()

        MyBase.EndDatabaseSearch()

        ' The grid is prepared first because the loops below read existing rows from fixedRows
        ' onward and take each element id from column 0.
        PrepareGridElem()

        Using db As New dcStatsDataContext(gDBConfigMgr.cxString)
            Dim iPeriode As Integer

            Dim dtDebut, dtFin As Date
            Dim row As C1.Win.C1FlexGrid.Row
            Dim mag_Itr As Integer

            Dim end_PeriodeByMag As Dictionary(Of Integer, CAResult)

            ' Starts as Nothing and is assigned only in store mode, which is also the only mode
            ' that reads it.
            Dim end_objOrMargByMag As Dictionary(Of Integer, Decimal) = Nothing

            ' Period indexes run 0 to 1 when only two periods are checked, otherwise 0 to 2. Each
            ' index is added to a column base, so one metric fills adjacent columns, e.g. turnover
            ' goes to columns 2, 3 and 4.
            For iPeriode = 0 To If(chkOnlyTwoPeriods.Checked, 1, 2)
                ' The bounds are inclusive, since the queries compare with >= and <=.
                GetPeriode(iPeriode, dtDebut, dtFin)
                If (ElemSelectorType = slBase.FilterTableType.FilterTableType_Magasin) Then
                    'Selection par magasin
                    Dim magQuery = From s In db.StatMags _
                                   Where elemList.Contains(s.idmag) _
                                   And s.date >= dtDebut And s.date <= dtFin _
                                   And s.totVente <> 0
                    'group dans une variable temporaire
                    Dim magQuery_1 = From s In magQuery _
                                     Group By s.idmag _
                                     Into ca = Sum(s.totVente), _
                                     pa = Sum(s.totAchat), _
                                     nbp = Sum(s.nbrArticle), _
                                     nbv = Sum(s.nbrVente), _
                                     pvht = Sum(s.totVenteHT), _
                                     nbrJour = Count(), _
                                     pass = Sum(s.nbrPassage)
                    ' Records with zero totVente are excluded above, so nbrJour counts only
                    ' records with sales. Grouping by idmag gives unique dictionary keys.
                    end_PeriodeByMag = magQuery_1.ToDictionary(Of Integer, CAResult)(Function(x) x.idmag, Function(y) New CAResult() With {.ca = y.ca, .pa = y.pa, .nbp = y.nbp, .nbv = y.nbv, .pvht = y.pvht, .nbrJ = y.nbrJour, .pass = y.pass})

                    '*** INI 3427----------
                    Dim magQuery_2 = From o In db.Objectifs _
                                     Where elemList.Contains(o.idMag) _
                                     And o.date >= dtDebut And o.date <= dtFin
                    'group dans une variable temporaire
                    Dim MagQuery_3 = From o In magQuery_2 _
                                     Group By o.idMag _
                                     Into obj = Sum(o.montant)

                    ' Stores with no objective records in the period are absent from this
                    ' dictionary.
                    end_objOrMargByMag = MagQuery_3.ToDictionary(Of Integer, Decimal)(Function(x) x.idMag, Function(y) y.obj)

                    '*** FIN 3427-----------

                Else
                    'Selection par client
                    Dim clientQuery = From s In db.StatClients _
                                     Where elemList.Contains(s.idClient) _
                                     And s.date >= dtDebut And s.date <= dtFin
                    'group dans une variable temporaire
                    Dim clientQuery_1 = From s In clientQuery _
                                     Group By s.idClient _
                                     Into ca = Sum(s.totVente), _
                                     pa = Sum(s.totAchat), _
                                     nbp = Sum(s.nbrArticle), _
                                     nbv = Sum(s.nbrVente), _
                                     pvht = Sum(s.totVenteHT)
                    ' Client mode keeps zero-sale records and assigns neither nbrJ nor pass.
                    end_PeriodeByMag = clientQuery_1.ToDictionary(Of Integer, CAResult)(Function(x) x.idClient, Function(y) New CAResult() With {.ca = y.ca, .pa = y.pa, .nbp = y.nbp, .nbv = y.nbv, .pvht = y.pvht})
                End If

                For mag_Itr = fixedRows To fgResult.Rows.Count - 1
                    row = fgResult.Rows(mag_Itr)

                    ' Chiffre d'affaire

                    Dim p_pv As KeyValuePair(Of Integer, CAResult) = end_PeriodeByMag.FirstOrDefault(Function(kv) kv.Key = CInt(row(0)))

                    '3427 ajout totalht
                    If p_pv.Value IsNot Nothing Then
                        ' An id missing from the results yields a default pair with a Nothing
                        ' value, so that row's cells for this period are left unwritten.
                        row(2 + iPeriode) = p_pv.Value.ca
                        row(37 + iPeriode) = p_pv.Value.nbp
                        row(60 + iPeriode) = p_pv.Value.pa
                        row(57 + iPeriode) = p_pv.Value.nbrJ
                        row(25 + iPeriode) = p_pv.Value.pass

                        ' Ratios that divide by nbv are skipped when it is zero; e.g. ca 1000 over
                        ' nbv 40 gives an average of 25 per invoice.
                        If (p_pv.Value.nbv <> 0) Then
                            row(43 + iPeriode) = p_pv.Value.nbv
                            row(49 + iPeriode) = p_pv.Value.nbp / p_pv.Value.nbv
                            row(53 + iPeriode) = p_pv.Value.ca / p_pv.Value.nbv
                        End If
                        ' Both the coefficient and the margin are written only when pa is nonzero;
                        ' e.g. ca 1200 and pa 800 give a coefficient of 1.5.
                        If (p_pv.Value.pa <> 0) Then
                            row(14 + iPeriode) = p_pv.Value.ca / p_pv.Value.pa
                            row(8 + iPeriode) = p_pv.Value.pvht - p_pv.Value.pa
                        End If

                        If p_pv.Value.pass <> 0 Then
                            ' Converting to Double forces a fractional result, so 30 invoices over
                            ' 20 passages gives 1.5.
                            row(31 + iPeriode) = CDbl(p_pv.Value.nbv) / CDbl(p_pv.Value.pass)
                        End If
                    End If

                    If (ElemSelectorType = slBase.FilterTableType.FilterTableType_Magasin) Then

                        ' A store missing from the objectives yields 0 and is skipped. Objective
                        ' columns are interleaved in pairs: period 0 uses 18 and 19, period 1 uses
                        ' 20 and 21, period 2 uses 22 and 23.
                        Dim p_objOrMarg As KeyValuePair(Of Integer, Decimal) = end_objOrMargByMag.FirstOrDefault(Function(kv) kv.Key = CInt(row(0)))
                        If (p_objOrMarg.Value <> 0) Then
                            row(18 + iPeriode * 2) = p_objOrMarg.Value
                            ' Achievement ratio, e.g. turnover 1200 against objective 1000 gives
                            ' 1.2.
                            row(19 + iPeriode * 2) = CDbl(row(2 + iPeriode)) / Convert.ToDouble(p_objOrMarg.Value)
                        End If
                    End If

                Next

            Next

            ' Calculate evolutions
            For mag_Itr = fixedRows To fgResult.Rows.Count - 1
                ' Evolutions run only after every period has been written, because they compare
                ' the period columns of the same row.
                Me.ComputeEvolutions(fgResult.Rows(mag_Itr))
            Next
        End Using

        ' Returns the number of selected elements, not the number of rows that received data.
        Return elemList.Count

    End Function

End Class
