' Post-search and result-grid behaviour for the statistics search form. After a search the
' grouping order is changed, and the total row gets derived ratio cells on top of the base totals.
' A category/supplier post-filter hides non-matching rows and then recomputes the totals. Zooming
' or looking up an article opens a statistics consultation form with model, date and mode data,
' and the custom menus export the rows or articles.
Imports Syvoza.slBase.defs
Imports Syvoza.slBase.DetailRecord
Imports Syvoza.slCommun.Utils
Imports Syvoza.slConnect
Imports Syvoza.slStVt.recstruct
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid

Partial Public Class frmStatRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region " Properties "

#End Region

    Protected Overrides Function PostProcessSearch() As Boolean
        ' Always reports success, so the grouping reorder is the only post-search step.
        ChangeGroupingOrder()
        Return True
    End Function


    Protected Overrides Sub ComputeTotal()
        MyBase.ComputeTotal()

        With fgResult.Rows(totalRow)

            ' Example: column 31 = 20 and column 28 = 80 give 20 / 100 = 0.2.
            If _typeStat <> 1 Then
                .Item(32) = CDbl(.Item(31)) / (CDbl(.Item(31)) + CDbl(.Item(28)))   'Ecart % ventes/ share
            End If

            If _typeStat <> 1 AndAlso slCommun.Utils.CanViewPA() Then
                ' Column 28 minus _pvtDivers is divided by column 29 minus _patDivers, e.g.
                ' (900-100)/(500-100) = 2. A zero denominator leaves the cell empty instead.
                If CDbl(.Item(29)) - _patDivers <> 0 Then
                    .Item(30) = (CDbl(.Item(28)) - _pvtDivers) / (CDbl(.Item(29)) - _patDivers)
                Else
                    .Item(30) = Nothing
                End If
            End If
        End With
    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)

        ' Without print preview and without any installed printer, detail printing stays off
        ' whatever enable is. Otherwise it also needs chkNoCumul unchecked.
        If Not MyPoste.DispPrintPrev AndAlso Not HasPrinterInstalled() Then
            btPrintDetail.Enabled = False
        Else
            btPrintDetail.Enabled = enable And Not chkNoCumul.Checked
        End If
        btPostFilter.Enabled = enable
    End Sub

    Private Sub PostFilter()
        Using frmPost As New slCommun.frmRecherchePostFilter
            ' Cancelling keeps the previous lists and the current row visibility.
            If frmPost.ShowDialog(_fournList, _catlist) <> DialogResult.OK Then Exit Sub
            _fournList = frmPost.FournFilterList
            _catlist = frmPost.CategFilterList
            For i = firstDataRow To lastDataRow
                ' Progress is the row index over the total grid row count.
                StepProgressBar(i / (fgResult.Rows.Count - 1))
                With fgResult.Rows(i)
                    ' An empty list means no filtering on that criterion. A row stays visible only
                    ' if it passes both the category (column 40) and supplier (column 41) tests.
                    .Visible = (_catlist.Count = 0 OrElse _catlist.Contains(CInt(.Item(40)))) _
                     AndAlso (_fournList.Count = 0 OrElse _fournList.Contains(CInt(.Item(41))))
                End With
            Next
            ' Totals are recomputed after the visibility change.
            ComputeTotal()
        End Using
    End Sub
#Region "Zoom grid"

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        ' Zoom only works when no client is selected; otherwise nothing opens.
        If _idClient = -1 Then
            Using fr As New frmStatConsult
                If _idVendeur <> -1 Then
                    fr.IdVendeur = _idVendeur
                    fr.NomVendeur = lblVendeur.Text
                End If

                fr.GCStatMode = UcGCFilter1.SelectedMode
                ' Takes the model id from column 39 of the grid's current row, not from gridRow,
                ' with no article and zero colour/size/length.
                fr.SetModelData(CInt(fgResult(fgResult.Row, 39)), -1, 0, 0, 0)
                fr.SetDateInfo(ucDateASel, ucDateVSel)
                fr.ShowDialog(_typeStat, slCommun.defs.gMagSelector.AllElemSelected)
            End Using
        End If
    End Sub

    Private Sub ViewStatArticle(ByVal idArt As Long)

        Dim idMod, idCoul, idTail, idLong As Integer

        Using cpe As New cProcExec("GetModFromArt")
            cpe.AddParam("idArt", idArt)
            cpe.AddParam("idMod", idMod, ParameterDirection.Output)
            cpe.AddParam("idCoul", idCoul, ParameterDirection.Output)
            cpe.AddParam("idTail", idTail, ParameterDirection.Output)
            cpe.AddParam("idLong", idLong, ParameterDirection.Output)
            cpe.Exec()

            idMod = cpe.IntParamValue("idMod")
            ' A model id of -1 means the article was not found, so the consultation form is never
            ' opened.
            If idMod = -1 Then
                SyvozaMessage.Show("Article inexistant", "Attention")
                Return
            Else
                idCoul = cpe.IntParamValue("idCoul")
                idTail = cpe.IntParamValue("idTail")
                idLong = cpe.IntParamValue("idLong")
            End If

        End Using

        Using fr As New frmStatConsult
            fr.SetModelData(idMod, idArt, idCoul, idTail, idLong)
            fr.SetDateInfo(ucDateASel, ucDateVSel)
            fr.ShowDialog(_typeStat, True)
        End Using

    End Sub
#End Region

    Protected Overrides Sub HandleCustomMenu1()
        If dataRows > 0 Then
            ' Stat types 1 and 3 export columns 0–14; the others export 0–16.
            If _typeStat = 1 OrElse _typeStat = 3 Then
                ExportToPHL(fgResult, firstDataRow, lastDataRow, 0, 14, Nothing, -1, False, False)
            Else
                ExportToPHL(fgResult, firstDataRow, lastDataRow, 0, 16, Nothing, -1, False, False)
            End If
        End If
    End Sub
    Protected Overrides Sub HandleCustomMenu2()
        ExportArt()
    End Sub


#Region "Status"
#End Region

End Class
