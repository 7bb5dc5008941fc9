' Fills the statistics grid for one statistic type, purchase or sale. The matching data view is
' loaded from the database, and each grid row is matched to its aggregated statistic row by
' article key. Derived prices, ratios and totals are then written into fixed grid columns.
' Purchase rows with no quantity and no cumulation take the article's last purchase price from the
' database.
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Imports C1.Data

Imports System.Transactions

Imports System.Data.SqlClient
Imports System.Data.Linq

Partial Public Class frmStatRechercheCopyToto
  Inherits frmBaseRech

#Region "methodes privees csgrille"

  Private Sub AppendResultGrid(ByVal stat As slCommun.defs.TypeStatEnum)
    Dim row As C1.Win.C1FlexGrid.Row
    Dim cumDataRow As C1.Data.C1DataRow
    Dim articleId As Integer
    Dim iturn, searchIndex As Integer
    Dim idArt As Integer

    _currentDv = GetWorkingDataView(stat)

    BeginDatabaseSearch()

    If stat = slCommun.defs.TypeStatEnum.Achat Then
      SetStatusInfo("Recherche des statistiques achat.")
    Else
      SetStatusInfo("Recherche des statistiques de vente.")
    End If

    Dim arr(0) As String
    arr(0) = _currentDv.TableViewName
    ' Only the table named by the current view is filled.
    DSRechStat.Fill(arr)

    EndDatabaseSearch()

    If stat = slCommun.defs.TypeStatEnum.Achat Then
      SetStatusInfo("Mise en place des statistiques achat.")
    Else
      SetStatusInfo("Mise en place des statistiques de vente.")
    End If

    For iturn = fixedRows To fgResult.Rows.Count - 1
      StepProgressBar(iturn / (fgResult.Rows.Count - 1))

      row = fgResult.Rows(iturn)
      ' The key comes from column 0 without cumulation and from column 54 otherwise; Find returns
      ' -1 when nothing matches, and that grid row is then left as it was.
      If chkNoCumul.Checked Then
        idArt = row(0)
        searchIndex = _currentDv.Find(idArt)
      Else
        articleId = row(54)
        searchIndex = _currentDv.Find(articleId)
      End If


      If searchIndex >= 0 Then

        cumDataRow = _currentDv.Item(searchIndex)
        Dim qte As Decimal

        Dim pv As Double = cumDataRow("pv")
        Dim pa As Double = cumDataRow("pa")

        '--- calcul du PA

        If stat = slCommun.defs.TypeStatEnum.Achat Then

          ' When retrocessions are excluded, their quantity is only shown in column 23; otherwise
          ' it is added to the purchased quantity before averaging.
          If chkStatAExcludeRetro.Checked Then
            qte = cumDataRow("qtt")
            row(23) = cumDataRow("qttRetro")
          Else
            qte = CDec(cumDataRow("qtt")) + CDec(cumDataRow("qttRetro"))
          End If

          ' A zero quantity avoids dividing; otherwise the price is the absolute amount per unit,
          ' e.g. pa 250 over qte 10 gives 12.5.
          If qte = 0 Then
            If chkNoCumul.Checked Then
              row(12) = GetDernierPA(CType(cumDataRow("idArt"), Long))
            Else
              row(12) = 0
            End If
          Else
            row(12) = Math.Abs(CType(pa / qte, Double))
          End If

          '--- PM
          If pa = 0 Then
            row(15) = 0
          Else
            row(15) = pv / pa
          End If

          '--- bruts

          '--- montant pa

          row(47) = pa

          '--- montant pv
          row(52) = pv

          '--- quantités
          row(22) = qte

          '--- date première facture
          row(49) = cumDataRow("prem")

          '--- date dernire facture
          row(20) = cumDataRow("dern")

          '--- Qtt des dernire facture 
          row(21) = cumDataRow("lastQttRecue")


        Else

          ' The discount rate below divides by the gross amount pv + remise, e.g. remise 10 on pv
          ' 90 gives 0.1.
          Dim remise As Double = cumDataRow("remise")

          '--- quantités
          qte = cumDataRow("qtt")
          If qte = 0 Then
            row(14) = 0
          Else
            row(14) = Math.Abs(CType(pv / qte, Double))
          End If

          If pa = 0 Then
            row(17) = 0
          Else
            row(17) = pv / pa
          End If


          '--- bruts

          '--- montant pv
          row(19) = pv


          '--- montant pa
          row(53) = pa

          '--- quantités
          row(24) = qte
          '--- date première facture
          row(42) = cumDataRow("prem")

          '--- date dernire facture
          row(43) = cumDataRow("dern")

          ' Removes VAT, e.g. pv 120 with tva 20 gives 100.
          row(18) = CDbl(pv) / (1 + CDbl(cumDataRow("tva")) / 100)

          ' The margin is the net sale amount minus the purchase amount.
          row(44) = CDbl(row(18)) - pa

          '--- remises

          row(51) = remise

          '--- taux remise

          row(16) = If(pv + remise = 0, 0, remise / (pv + remise))
        End If

        '--- prix moyens

        If CDbl(row(22)) = 0 Then
          ' Column 22 is filled only by the purchase branch and column 24 only by the sale branch,
          ' so the ratio uses whatever the other statistic type left there.
          row(48) = Nothing
        Else
          row(48) = CDbl(row(24)) / CDbl(row(22))
        End If

      End If
    Next
  End Sub

  ''' <summary>
  ''' First raises an exception when no article has this id.
  ''' </summary>
  Private Function GetDernierPA(ByVal idArt As Long) As Decimal

    Using dcS As New dcStatsDataContext(slConnect.defs.gDBConfigMgr.cxString)
      Return (From f In dcS.Articles
          Where f.id = idArt
          Select f).First.dernierPA

    End Using
  End Function


#End Region

End Class
