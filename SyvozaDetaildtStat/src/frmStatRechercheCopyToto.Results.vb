' Drives the results side of a statistics search form: it adjusts buttons after a search,
' recomputes the derived cells of the total row, filters rows by supplier and category, and opens
' detail dialogs. The fields _typeStat, _fournList, _catlist and the date selectors are shared by
' these methods. ZoomGrid and ViewStatArticle both choose their dialog from chkNoCumul: when it is
' checked they open an article-level consultation, otherwise a model-level one. ComputeTotal is
' called again after filtering so that the total row matches the filtered rows.
Imports Syvoza.slBase.defs
Imports Syvoza.slBaseGrid
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slCommun.Utils
Imports Syvoza.slStock
Imports Syvoza.slTools
Imports Syvoza.slCommun.Utils.StringUtils
Imports C1.Win.C1FlexGrid

Partial Public Class frmStatRechercheCopyToto
    Inherits frmBaseRech

    Private WithEvents frmS As New frmStatus

    ''' <summary>
    ''' Restores the grouping combo to idGroup. btDisposDepot is shown only for a global sales
    ''' statistic with exactly one warehouse and exactly one selected store. It always returns True.
    ''' </summary>
    Protected Overrides Function PostProcessSearch() As Boolean
        cbGroupement.SelectedIndex = idGroup

        Me.btDisposDepot.Visible = _typeStat = TypeStatEnum.GlobalVente And _entrepots.Count = 1 And gMagSelector.SelectedElemCount = 1

        Return True
    End Function

    ''' <summary>
    ''' The base class fills the total row first. This override then replaces two derived cells,
    ''' which cannot be summed, with ratios taken from that row's totals.
    ''' </summary>
    Protected Overrides Sub ComputeTotal()
        MyBase.ComputeTotal()

        If _typeStat <> TypeStatEnum.GlobalPur Then
            With Me.fgResult.Rows(totalRow)
                ' Example: CAHT 600 and PVTTotalCalc 400 give 600 / (600 + 400) = 0.6.
                .Item(ColMenu.MargeBrute) = CDbl(.Item(ColMenu.CAHT)) / (CDbl(.Item(ColMenu.CAHT)) + CDbl(.Item(ColMenu.PVTTotalCalc)))
            End With
        End If
        ' The price ratio uses purchase values, so it is computed only for non-purchase statistics
        ' and only when CanViewPA allows it.
        If _typeStat <> TypeStatEnum.GlobalPur AndAlso CanViewPA() Then
            With Me.fgResult.Rows(totalRow)
                ' The miscellaneous amounts are removed from both sides before dividing. Example:
                ' PVT 1000 minus 100 over PAT 500 minus 50 gives 900 / 450 = 2. A zero divisor
                ' clears the cell instead of dividing.
                If CDbl(.Item(ColMenu.PATTotalCalc)) - _patDivers <> 0 Then
                    .Item(ColMenu.RecalcPVTUnit) = (CDbl(.Item(ColMenu.PVTTotalCalc)) - _pvtDivers) / (CDbl(.Item(ColMenu.PATTotalCalc)) - _patDivers)
                Else
                    .Item(ColMenu.RecalcPVTUnit) = Nothing
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Detail printing needs either print preview or an installed printer. Without both it stays
    ''' disabled whatever enable is. Otherwise it follows enable, but only in cumulative mode.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        If Not MyPoste.DispPrintPrev AndAlso Not HasPrinterInstalled() Then
            btPrintDetail.Enabled = False
        Else
            btPrintDetail.Enabled = enable And Not chkNoCumul.Checked
        End If
        Me.btPostFilter.Enabled = enable
        ' Preparing an order requires the button to be visible, exactly one selected store and
        ' non-cumulative mode.
        Me.btPrepareCommande.Enabled = btPrepareCommande.Visible And enable And gMagSelector.SelectedElemCount = 1 And chkNoCumul.Checked
        ' Both buttons are hidden whenever actions are toggled; btDisposDepot keeps, when actions are
        ' enabled at the end of a search, what PostProcessSearch (run just before) gave it.
        Me.btValidCommande.Visible = False
        If Not enable Then Me.btDisposDepot.Visible = False
    End Sub

    ''' <summary>
    ''' The dialog opens with the current lists, and they are replaced only on OK. An empty list
    ''' imposes no condition for its criterion, so a row is shown when it matches both non-empty
    ''' lists.
    ''' </summary>
    Private Sub PostFilter()
        Using oFRPF As New frmRecherchePostFilter()
            If oFRPF.ShowDialog(_fournList, _catlist) = Windows.Forms.DialogResult.OK Then
                _fournList = oFRPF.FournFilterList
                _catlist = oFRPF.CategFilterList
                For i As Integer = Me.firstDataRow To Me.lastDataRow
                    ' The progress fraction uses floating division over Rows.Count - 1. Example:
                    ' with 101 rows, row 50 reports 0.5.
                    MyBase.StepProgressBar(i / (Me.fgResult.Rows.Count - 1))
                    With fgResult.Rows(i)
                        .Visible = (_catlist.Count = 0 OrElse _catlist.Contains(CInt(.Item(ColMenu.idCateg)) _
                        )) AndAlso (_fournList.Count = 0 OrElse _fournList.Contains(CInt(.Item(ColMenu.idFourn))))
                    End With
                Next
                ComputeTotal()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Acts only when no client filter is set (_idClient = -1). It reads the grid's current row
    ''' fgResult.Row rather than the gridRow argument.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        If _idClient = -1 Then
            If chkNoCumul.Checked Then
                Using frm As New frmStartArticleConsult
                    frm.typeStat = Me._typeStat
                    frm.idArt = fgResult(fgResult.Row, ColMenu.idart)
                    frm.idMod = fgResult(fgResult.Row, ColMenu.idModele)
                    frm.ean = fgResult(fgResult.Row, ColMenu.EAN)
                    frm.coul = fgResult(fgResult.Row, ColMenu.coul)
                    frm.tail = fgResult(fgResult.Row, ColMenu.tail)
                    frm.longueur = fgResult(fgResult.Row, ColMenu.long)
                    frm.observation = fgResult(fgResult.Row, ColMenu.Observation)
                    ' Purchase dates are passed unless the statistic is sales-only. Sales dates
                    ' are passed unless it is purchase-only. The order date is passed only when
                    ' unsold articles are excluded and the StockCommande column group is active.
                    If _typeStat <> TypeStatEnum.GlobalVente Then
                        frm.ucDateASel = Me.ucDateASel
                    End If
                    If _typeStat <> TypeStatEnum.GlobalPur Then
                        frm.ucDateVSel = Me.ucDateVSel
                    End If
                    If Not Me.chkArticlesNonVendus.Checked AndAlso _colGroupValues(ColMenu.StockCommande) Then
                        frm.ucDateCom = Me.ucDateComSel
                    End If
                    frm.ShowDialog()
                End Using
            Else
                Using frm As New frmStatConsult
                    ' The seller is forwarded only when the search was limited to one seller.
                    If _idVendeur <> -1 Then
                        frm.IdVendeur = _idVendeur
                        frm.NomVendeur = lblVendeur.Text
                    End If
                    frm.GCStatMode = UcGCFilterTypeVente.SelectedMode
                    ' Only the model id is given here; the article and the colour, size and length
                    ' ids are left at -1, 0, 0, 0.
                    frm.SetModelData(fgResult.Item(fgResult.Row, ColMenu.idModele), -1, 0, 0, 0)
                    frm.SetDateInfo(Me.ucDateASel, Me.ucDateVSel)
                    frm.ShowDialog(_typeStat, gMagSelector.AllElemSelected)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves an article id into its model and variant ids through GetModFromArt. A returned
    ''' model id of -1 means the article does not exist, so a message is shown and nothing opens.
    ''' The variant ids are read only after that check.
    ''' </summary>
    Private Sub ViewStatArticle(ByVal idArt As Long)
        Dim idMod, idCoul, idTail, idLong As Integer
        Using cmd As New cProcExec("GetModFromArt")
            cmd.AddParam("idArt", idArt)
            cmd.AddParam("idMod", idMod, Data.ParameterDirection.Output)
            cmd.AddParam("idCoul", idCoul, Data.ParameterDirection.Output)
            cmd.AddParam("idTail", idTail, Data.ParameterDirection.Output)
            cmd.AddParam("idLong", idLong, Data.ParameterDirection.Output)
            cmd.Exec()
            idMod = cmd.IntParamValue("idMod")
            If idMod = -1 Then
                SyvozaMessage.Show("Article inexistant", "Attention")
                Return
            End If
            idCoul = cmd.IntParamValue("idCoul")
            idTail = cmd.IntParamValue("idTail")
            idLong = cmd.IntParamValue("idLong")
        End Using
        ' The article dialog needs display strings that GetModFromArt does not return.
        ' GetArtGeneralInfo supplies them, but only EAN, colour, size and length are read from it.
        If chkNoCumul.Checked Then
            Using cmd2 As New cProcExec("GetArtGeneralInfo")
                cmd2.AddParam("idArt", idArt, Data.ParameterDirection.InputOutput)
                cmd2.AddParam("codeEAN", "", 15, Data.ParameterDirection.InputOutput)
                cmd2.AddParam("nomFourn", "", 32, Data.ParameterDirection.Output)
                cmd2.AddParam("nomMod", "", 50, Data.ParameterDirection.Output)
                cmd2.AddParam("nomSCat", "", 50, Data.ParameterDirection.Output)
                cmd2.AddParam("nomCat", "", 50, Data.ParameterDirection.Output)
                cmd2.AddParam("couleur", "", 25, System.Data.ParameterDirection.Output)
                cmd2.AddParam("taille", "", 10, System.Data.ParameterDirection.Output)
                cmd2.AddParam("longueur", "", 10, System.Data.ParameterDirection.Output)
                cmd2.Exec()
                Using frm As New frmStartArticleConsult
                    frm.typeStat = Me._typeStat
                    frm.idArt = idArt
                    frm.idMod = idMod
                    frm.ean = cmd2.StrParamValue("codeEAN")
                    frm.coul = cmd2.StrParamValue("couleur")
                    frm.tail = cmd2.StrParamValue("taille")
                    frm.longueur = cmd2.StrParamValue("longueur")
                    If _typeStat <> TypeStatEnum.GlobalVente Then
                        frm.ucDateASel = Me.ucDateASel
                    End If
                    If _typeStat <> TypeStatEnum.GlobalPur Then
                        frm.ucDateVSel = Me.ucDateVSel
                    End If
                    If Not Me.chkArticlesNonVendus.Checked AndAlso _colGroupValues(ColMenu.StockCommande) Then
                        frm.ucDateCom = Me.ucDateComSel
                    End If
                    frm.ShowDialog()
                End Using
            End Using

        Else
            ' In cumulative mode the model dialog receives all resolved variant ids and is opened
            ' with True as its second argument.
            Using frm As New frmStatConsult
                frm.SetModelData(idMod, idArt, idCoul, idTail, idLong)
                frm.SetDateInfo(Me.ucDateASel, Me.ucDateVSel)
                frm.ShowDialog(_typeStat, True)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Exports only when there are data rows. Purchase and stock statistics pass 22 as the fifth
    ''' argument; every other type passes 24.
    ''' </summary>
    Protected Overrides Sub HandleCustomMenu1()
        If Me.dataRows > 0 Then
            If _typeStat = TypeStatEnum.GlobalPur OrElse _typeStat = TypeStatEnum.Stock Then
                ExportToPHL(Me.fgResult, firstDataRow, lastDataRow, 0, 22, Nothing, -1, False, False)
            Else
                ExportToPHL(Me.fgResult, firstDataRow, lastDataRow, 0, 24, Nothing, -1, False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegates the second custom menu entry to ExportArt.
    ''' </summary>
    Protected Overrides Sub HandleCustomMenu2()
        ExportArt()
    End Sub


End Class
