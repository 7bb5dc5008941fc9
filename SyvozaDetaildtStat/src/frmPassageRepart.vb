' Builds an hourly table of passages, sales count, conversion rate and revenue for the selected
' stores and date range. FillGrid runs three queries, each grouped by hour: passage counts from
' Passage joined to Caisses, ticket counts from Tickets, and revenue from StatVentes. Rows come
' only from the passage hours, and the sales and revenue for each hour are looked up by the same
' key.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.Detail.dtStat.EStats
Public Class frmPassageRepart
    ''' <summary>
    ''' The position of each descriptor is the column index that colDef names, so this list and the
    ''' enum must keep the same order.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From _
    {New cGridColDesc("Heure", cGridColDesc.gridColType.gcInt), New cGridColDesc("Nbr. passages", cGridColDesc.gridColType.gcInt, 2), _
                         New cGridColDesc("Nbr. ventes", cGridColDesc.gridColType.gcInt, 2), _
                         New cGridColDesc("Tx transformation", cGridColDesc.gridColType.gcPercent, 2), _
                         New cGridColDesc("C.A", cGridColDesc.gridColType.gcMoney, 2)}


    Public Enum colDef
        heure
        NbrPass
        NbrVentes
        TxTrans
        CA
    End Enum
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        ColList = myColList
        AddAverageCol(colDef.TxTrans, 2, C1.Win.C1FlexGrid.AggregateEnum.Sum)
        RequiredAccess = slBase.UserAccess.[readOnly]
    End Sub

    ''' <summary>
    ''' Pads a three-character time with a leading zero and then reads its first two characters as
    ''' the hour, for example "930" becomes "0930" and gives 9, and "1415" gives 14.
    ''' </summary>
    Function convertion(ByVal heure As String) As Integer

        If heure.Length = 3 Then 'pour gerer les heures 001 a 009
            heure = "0" + heure 'pour les convertir en 001 a 009
        End If
        Return CInt(heure.Substring(0, 2))

    End Function


    Protected Overrides Function FillGrid() As Integer

        Dim MyId As List(Of Integer) = gMagSelector.SelectedElemListOfInt 'Selecteur de magasins, renvoie liste d'Id

        Dim MyRow As C1.Win.C1FlexGrid.Row
        Using MyStat As New dcStatsDataContext(gDBConfigMgr.cxString)

            Dim lstPassages = From c In MyStat.Caisses Join p In MyStat.Passage On c.id Equals p.idCaisse _
                            Where (c.date >= UcDateRange1.StartDate) And (c.date <= UcDateRange1.EndDate) And (MyId.Contains(c.idMag)) _
                            Group By key = p.heure.Hour Into nbrPass = Sum(p.cnt) Order By key

            ' The bitwise And keeps only tickets that do not have the TicketVenteReglt option bit
            ' set.
            Dim lstVentes = From c In MyStat.Caisses Join t In MyStat.Tickets On c.id Equals t.idCaisse _
              Where (c.date >= UcDateRange1.StartDate) And (c.date <= UcDateRange1.EndDate) And ((t.optionTicket And slBase.TicketOptions.TicketVenteReglt) = 0) And (MyId.Contains(c.idMag)) _
              Group By key = t.heure.Hour Into nbrVt = Count() Order By key

            ' This query stays on the database side, and the grouping below switches to
            ' AsEnumerable because convertion cannot be translated to SQL.
            Dim lstvente As IQueryable(Of StatVente) = From s In MyStat.StatVentes _
                            Where (s.date >= UcDateRange1.StartDate) And (s.date <= UcDateRange1.EndDate) _
                            And (MyId.Contains(s.idMag))

            ' The hour is taken from heure through convertion and must match the Hour
            ' keys used for passages.
            Dim lstCa = (From s In lstvente.AsEnumerable() _
                            Group By key = convertion(s.heure) Into ca = Sum(s.prixVente * s.quantite) Order By key).ToList()

            ' Each pass through this loop runs the lstVentes query again to find the match for the
            ' current hour.
            For Each rep In lstPassages

                MyRow = fgResult.Rows.Add()
                MyRow(colDef.heure) = rep.key
                MyRow(colDef.NbrPass) = rep.nbrPass
                Dim myVente = (From f In lstVentes Where f.key = rep.key).FirstOrDefault
                ' FirstOrDefault returns Nothing when no sale falls in this hour, so both the
                ' count and the rate are set to zero.
                If myVente Is Nothing Then
                    MyRow(colDef.NbrVentes) = 0
                    MyRow(colDef.TxTrans) = 0
                Else
                    MyRow(colDef.NbrVentes) = myVente.nbrVt
                    ' For example, 12 sales over 48 passages gives 0.25, which the percent column
                    ' displays.
                    MyRow(colDef.TxTrans) = myVente.nbrVt / rep.nbrPass
                End If

                Dim myCa = (From f In lstCa Where f.key = rep.key).FirstOrDefault
                If myCa Is Nothing Then
                    MyRow(colDef.CA) = 0
                Else
                    MyRow(colDef.CA) = myCa.ca
                End If

            Next
            ' Calling Count runs the passage query once more to get the number of rows added.
            Return lstPassages.Count
        End Using
    End Function

End Class
