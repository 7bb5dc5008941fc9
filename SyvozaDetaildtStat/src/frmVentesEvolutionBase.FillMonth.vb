' Fills a month-per-row results grid with sales figures for up to three periods and derives ratios
' from them. FillGridMonth prepares the grid and then handles each period in turn. For each period
' it gets a date range from GetPeriode and sums figures per calendar month, from store statistics
' plus targets or from client statistics. It writes those sums into columns offset by the period
' index, in rows whose column 0 holds a month number. ComputeEvolutions runs on each row only
' after all periods are written, so it sees every period's values.
Imports System
Imports System.Linq
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports Syvoza.Detail.dtStat.EStats
Imports Syvoza.Detail.dtStat.EStats.ExtensionMethods
Imports Syvoza.Internal.dtStat
Imports Syvoza.slBase
Imports Syvoza.slBase.Enums
Imports Syvoza.slBaseGrid
Imports Syvoza.slConnect

#Region "fragment : classes de regroupement"

Partial Public Class frmVentesEvolutionBase
    Inherits frmBaseRech

#Region "Initialisations"
    Protected Function FillGridMonth() As Integer

        Dim wDate1 As Date
        Dim wDate2 As Date

        Dim CAs As Dictionary(Of Integer, CAResult)
        ' Only the store branch assigns Objs, so for client selections it stays Nothing and the
        ' target columns are never written.
        Dim Objs As Dictionary(Of Integer, Decimal) = Nothing

        BeginDatabaseSearch()

        EndDatabaseSearch()

        ' The loops below rely on the rows set up here, reading a month number from column 0 of
        ' each row from fixedRows on.
        PrepareGridMonth()

        Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)

            Dim P_To As Integer

            ' A checked box gives periods 0 and 1 only; otherwise periods 0, 1 and 2 are filled.
            P_To = If(chkOnlyTwoPeriods.Checked, 1, 2)

            For p As Integer = 0 To P_To

                GetPeriode(p, wDate1, wDate2)

                If ElemSelectorType = FilterTableType.Mag Then
                    ' Grouping uses the month alone, so days of the same calendar month in
                    ' different years within the range are summed together.
                    CAs = (From s In dc.StatMags _
                            Where s.idmag = idElem And s.date >= wDate1 And s.date <= wDate2 _
                            Group s By s.date.Month Into _
                                        ca = Sum(s.totVente), _
                                        pa = Sum(s.totAchat), _
                                        nbp = Sum(s.nbrArticle), _
                                        nbv = Sum(s.nbrVente), _
                                        pvht = Sum(s.totVenteHT), _
                                        nbrJour = Count(), _
                                        pass = Sum(s.nbrPassage) _
                    ).ToDictionary(Function(x) x.Month,
                                    Function(y) New CAResult() With {.ca = y.ca, .pa = y.pa, .nbp = y.nbp, .nbv = y.nbv, .pvht = y.pvht, .nbrJ = y.nbrJour, .pass = y.pass})
                    Objs = (From o In dc.Objectifs _
                           Where o.idMag = idElem And o.date >= wDate1 And o.date <= wDate2 _
                           Group o By o.date.Month Into _
                                    obj = Sum(o.montant) _
                           ).ToDictionary(Function(x) x.Month,
                                           Function(y) y.obj)
                Else
                    ' Client statistics supply no day count or passage total, so nbrJ and pass are
                    ' not set for this branch.
                    CAs = (From s In dc.StatClients _
                           Where s.idClient = idElem And s.date >= wDate1 And s.date <= wDate2 _
                           Group s By s.date.Month Into _
                                    ca = Sum(s.totVente), _
                                    pa = Sum(s.totAchat), _
                                    nbp = Sum(s.nbrArticle), _
                                    nbv = Sum(s.nbrVente), _
                                    pvht = Sum(s.totVenteHT) _
                           ).ToDictionary(Function(x) x.Month,
                                           Function(y) New CAResult() With {.ca = y.ca, .pa = y.pa, .nbp = y.nbp, .nbv = y.nbv, .pvht = y.pvht})
                End If

                For i As Integer = fixedRows To fgResult.Rows.Count - 1

                    With fgResult.Rows(i)
                        Dim Res As KeyValuePair(Of Integer, CAResult)

                        ' When the month is absent, FirstOrDefault returns a default pair whose
                        ' Value is Nothing, which the next test catches.
                        Res = CAs.FirstOrDefault(Function(x) x.Key = CInt(.Item(0)))
                        If Res.Value IsNot Nothing Then
                            .Item(2 + p) = Res.Value.ca
                            .Item(37 + p) = Res.Value.nbp
                            .Item(60 + p) = Res.Value.pa
                            .Item(57 + p) = Res.Value.nbrJ
                            .Item(25 + p) = Res.Value.pass
                            ' Each ratio is written only when its divisor is non-zero. For
                            ' example, nbp 30 and nbv 10 put 3 in column 49+p.
                            If (Res.Value.nbv <> 0) Then
                                .Item(43 + p) = Res.Value.nbv
                                .Item(49 + p) = Res.Value.nbp / Res.Value.nbv
                                .Item(53 + p) = Res.Value.ca / Res.Value.nbv
                            End If
                            If (Res.Value.pa <> 0) Then
                                ' Sales over purchases, so ca 150 and pa 100 give 1.5. The margin
                                ' below uses the net sales total.
                                .Item(14 + p) = (Res.Value.ca / Res.Value.pa)
                                .Item(8 + p) = Res.Value.pvht - Res.Value.pa
                            End If

                            If Res.Value.pass <> 0 Then
                                .Item(31 + p) = Res.Value.nbv / Res.Value.pass
                            End If

                        End If

                        If Objs IsNot Nothing Then
                            Dim Res2 = Objs.FirstOrDefault(Function(x) x.Key = CInt(.Item(0)))
                            ' A missing month yields a default Value of 0, so absent and zero
                            ' targets are both skipped.
                            If Res2.Value <> 0 Then
                                ' Targets use two columns per period, so period 1 writes the
                                ' target to 20 and the achievement rate to 21. For example, sales
                                ' 1200 against a target of 1000 give 1.2.
                                .Item(18 + p * 2) = Res2.Value
                                .Item(19 + p * 2) = CDbl(.Item(2 + p)) / Convert.ToDouble(Res2.Value)
                            End If
                        End If
                    End With

                Next

            Next

            ' This runs after the period loop so that evolutions compare fully filled period
            ' columns.
            For i As Integer = fixedRows To fgResult.Rows.Count - 1

                ComputeEvolutions(fgResult.Rows(i))

            Next

        End Using

        ' Returns the fixed value 12 whatever the queries found.
        Return 12

    End Function

#End Region

End Class

#End Region
