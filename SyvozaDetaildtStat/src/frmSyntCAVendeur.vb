' Builds a per-salesperson revenue summary for a chosen date range. FillGrid refills the data set
' and writes one grid row per seller. Each row holds raw amounts and counts plus ratios derived
' from them, and the rows are then sorted by revenue. ComputeTotal runs after the base class has
' filled the total row, and uses that row to compute each seller's share of total revenue. The
' rbReel radio button chooses between all-sales and real-sales columns, and that choice is also
' passed on when a row is zoomed into the detail dialog. The active-sellers checkbox is saved with
' the dialog options and adds a filter during the data fill.
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid

Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools

Public Class frmSyntCAVendeur
    Inherits Syvoza.slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Column positions are the grid column indices, so this order must stay aligned with colDef.
    ''' Same-header pairs such as the two "C.A." entries differ only in their third argument, and
    ''' colDef tells the all-sales variant from the real-sales one.
    ''' </summary>
    Private myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) From {
        New cGridColDesc("Vendeur", cGridColDesc.gridColType.eColString),
        New cGridColDesc("C.A.", cGridColDesc.gridColType.eColE2, 2),
        New cGridColDesc("C.A.", cGridColDesc.gridColType.eColE2, 3),
        New cGridColDesc("% C.A. Tot", cGridColDesc.gridColType.eColPerc),
        New cGridColDesc("Nbr pièces", cGridColDesc.gridColType.eColNbr, 2),
        New cGridColDesc("Nbr pièces", cGridColDesc.gridColType.eColNbr, 3),
        New cGridColDesc("Nbr ventes", cGridColDesc.gridColType.eColInt, 2),
        New cGridColDesc("Nbr ventes", cGridColDesc.gridColType.eColInt, 3),
        New cGridColDesc("Jour moyen", cGridColDesc.gridColType.eColE2),
        New cGridColDesc("Jour moyen", cGridColDesc.gridColType.eColE2, 1),
        New cGridColDesc("Panier moyen", cGridColDesc.gridColType.eColE2),
        New cGridColDesc("Panier moyen", cGridColDesc.gridColType.eColE2, 1),
        New cGridColDesc("pce/vte", cGridColDesc.gridColType.eColP2),
        New cGridColDesc("pce/vte", cGridColDesc.gridColType.eColP2, 1),
        New cGridColDesc("Nbr jours", cGridColDesc.gridColType.eColInt, 3),
        New cGridColDesc("Remise", cGridColDesc.gridColType.eColE2, 2),
        New cGridColDesc("Coef Remise", cGridColDesc.gridColType.eColPerc),
        New cGridColDesc("idVendeur", cGridColDesc.gridColType.eColInt, 1)}

    ''' <summary>
    ''' Indices into fgResult columns matching myColList entry by entry; lastCol equals the 18
    ''' columns defined.
    ''' </summary>
    Enum colDef
        nomVendeur = 0
        CA = 1
        CAReel = 2
        pourcCA = 3
        nbrPieces = 4
        nbrPiecesReel = 5
        nbrVentes = 6
        nbrVentesReel = 7
        jourMoyen = 8
        jourMoyenReel = 9
        panierMoyen = 10
        panierMoyenReel = 11
        nbrPparV = 12
        nbrPparVReel = 13
        nbJour = 14
        remise = 15
        coefRemise = 16
        idVendeur = 17
        lastCol
    End Enum

    'Surcharge de la méthode New
    Public Sub New()
        InitializeComponent()
        '   Retailler automatiquement pour tenir compte des propriétés visibles/collapsed
        szDialog.AutoSizeMode = 1
        ' Each AddAverageCol call below names a result column, then the numerator and denominator
        ' columns that FillGrid divides for that same row, e.g. jourMoyen = CA / nbJour.
        ColList = myColList
        ' Indiquer que la colonne 12 (Nbr pce/v) est la moyenne des deux colonnes 4, 6
        AddAverageCol(colDef.nbrPparV, colDef.nbrPieces, colDef.nbrVentes)
        ' Indiquer que la colonne 13 (Nbr pce/v Réel) est la moyenne des deux colonnes 5, 7
        AddAverageCol(colDef.nbrPparVReel, colDef.nbrPiecesReel, colDef.nbrVentesReel)
        ' Indiquer que la colonne 8 (Jour moyen) est la moyenne des deux colonnes 1, 14
        AddAverageCol(colDef.jourMoyen, colDef.CA, colDef.nbJour)
        ' Indiquer que la colonne 9 (Jour moyen Réel) est la moyenne des deux colonnes 2, 14
        AddAverageCol(colDef.jourMoyenReel, colDef.CAReel, colDef.nbJour)
        ' Indiquer que la colonne 10 (Panier moyen) est la moyenne des deux colonnes 1, 6
        AddAverageCol(colDef.panierMoyen, colDef.CA, colDef.nbrVentes)
        ' Indiquer que la colonne 11 (Panier moyen Réel) est la moyenne des deux colonnes 2, 7
        AddAverageCol(colDef.panierMoyenReel, colDef.CAReel, colDef.nbrVentesReel)
        ' Le tableau n'est pas editable
        fgAllowEdit = False
        fgAllowGrouping = False
        fixedRows = 1
        RequiredAccess = UserAccess.eUsageRead
    End Sub

    ''' <summary>
    ''' Sets the icon and the tooltips of the two sales-type radio buttons before the base dialog is
    ''' shown.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        ' Icone
        SetIcon(My.Resources.SynthV_16)
        tTip.SetToolTip(rbReel, "Ventes Réelles (A l'exclusion des échanges, acomptes,...)")
        tTip.SetToolTip(rbVentes, "Toutes les Ventes (Y compris les échanges, acomptes,...)")
        ' Afficher Dialogue
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        ' Applied after the base preparation so the visibility chosen by rbReel is not
        ' overwritten.
        MajGridTypeVente()
    End Sub

    ''' <summary>
    ''' Shows one member of each of four column pairs (pieces, sales, pieces per sale, average
    ''' basket) according to rbReel. The CA and daily average pairs stay visible in both modes.
    ''' Columns are resized afterwards because hidden columns change the layout.
    ''' </summary>
    Private Sub MajGridTypeVente()
        With fgResult
            If rbReel.Checked Then
                .Cols(colDef.nbrPparV).Visible = False
                .Cols(colDef.nbrPparVReel).Visible = True
                .Cols(colDef.nbrVentes).Visible = False
                .Cols(colDef.nbrVentesReel).Visible = True
                .Cols(colDef.nbrPieces).Visible = False
                .Cols(colDef.nbrPiecesReel).Visible = True
                .Cols(colDef.panierMoyen).Visible = False
                .Cols(colDef.panierMoyenReel).Visible = True
            Else
                .Cols(colDef.nbrPparV).Visible = True
                .Cols(colDef.nbrPparVReel).Visible = False
                .Cols(colDef.nbrVentes).Visible = True
                .Cols(colDef.nbrVentesReel).Visible = False
                .Cols(colDef.nbrPieces).Visible = True
                .Cols(colDef.nbrPiecesReel).Visible = False
                .Cols(colDef.panierMoyen).Visible = True
                .Cols(colDef.panierMoyenReel).Visible = False
            End If
            .AutoSizeCols()
        End With
    End Sub

    ''' <summary>
    ''' Returns the number of sellers loaded, or 0 when the query returns nothing, in which case no
    ''' rows are added.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim nbrVente As Integer
        Dim nbreVenteReel As Integer
        Dim nbJour As Integer

        BeginDatabaseSearch()

        ucDateSel.Store()

        ' Clearing first keeps earlier results from piling up; the BeforeFill handler may restrict
        ' this fill to active sellers.
        DSSynthCAVendeur.Clear()
        DSSynthCAVendeur.Fill()

        ' EndDatabaseSearch is called on both the empty and the non-empty path.
        If dvSynthCAVendeur.Count = 0 Then
            EndDatabaseSearch()
            Return 0
        End If

        EndDatabaseSearch()

        ' Remplir le tableau
        Dim i As Integer
        Dim objCount As C1.Data.C1DataRow
        Dim aRow As Row
        For i = 0 To dvSynthCAVendeur.Count - 1
            objCount = dvSynthCAVendeur.Item(i)
            aRow = fgResult.Rows.Add()
            nbrVente = objCount("nbrVente")
            nbreVenteReel = objCount("nbreVenteReel")
            nbJour = objCount("nbJour")
            aRow(colDef.idVendeur) = objCount("id")
            aRow(colDef.nomVendeur) = objCount("prenom") & " " & objCount("nom")
            aRow(colDef.CA) = objCount("CA")
            aRow(colDef.CAReel) = objCount("totVenteReel")
            aRow(colDef.remise) = objCount("remise")
            ' Share of the discount in the pre-discount amount, e.g. remise 20 and CA 180 give 20
            ' / 200 = 0.10.
            aRow(colDef.coefRemise) = CDbl(objCount("remise")) / (CDbl(objCount("remise")) + CDbl(objCount("CA")))
            aRow(colDef.nbrVentes) = nbrVente
            aRow(colDef.nbrVentesReel) = nbreVenteReel
            aRow(colDef.nbrPieces) = objCount("nbrArticle")
            aRow(colDef.nbrPiecesReel) = objCount("nbreArticleReel")
            aRow(colDef.nbJour) = nbJour
            ' Average revenue per day, e.g. CA 3100 over nbJour 31 gives 100.
            aRow(colDef.jourMoyen) = CDbl(objCount("CA")) / nbJour
            aRow(colDef.jourMoyenReel) = CDbl(objCount("totVenteReel")) / nbJour
            ' With zero sales the ratios are set to 0 instead of dividing; otherwise e.g. 45
            ' articles over 15 sales give 3 pieces per sale.
            If nbrVente = 0 Then
                aRow(colDef.nbrPparV) = 0
                aRow(colDef.panierMoyen) = 0
            Else
                aRow(colDef.nbrPparV) = CDec(objCount("nbrArticle")) / nbrVente
                aRow(colDef.panierMoyen) = CDbl(objCount("CA")) / nbrVente
            End If
            If nbreVenteReel = 0 Then
                aRow(colDef.nbrPparVReel) = 0
                aRow(colDef.panierMoyenReel) = 0
            Else
                aRow(colDef.nbrPparVReel) = CDec(objCount("nbreArticleReel")) / nbreVenteReel
                aRow(colDef.panierMoyenReel) = CDbl(objCount("totVenteReel")) / nbreVenteReel
            End If
        Next
        ' Rows are ordered by all-sales revenue whichever sales type is selected.
        fgResult.Sort(SortFlags.Descending, colDef.CA)
        Return dvSynthCAVendeur.Count()
    End Function

    ''' <summary>
    ''' The base call runs first so the total row holds the column totals used here. Each seller's
    ''' share uses real or all-sales revenue according to rbReel, e.g. 2500 out of 10000 gives 0.25.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        Dim i As Integer
        MyBase.ComputeTotal(clearGrid)

        For i = firstDataRow To lastDataRow
            If rbReel.Checked Then
                fgResult(i, colDef.pourcCA) = CDbl(fgResult(i, colDef.CAReel)) / CDbl(fgResult(totalRow, colDef.CAReel))
            Else
                fgResult(i, colDef.pourcCA) = CDbl(fgResult(i, colDef.CA)) / CDbl(fgResult(totalRow, colDef.CA))
            End If
        Next
        ' The total discount coefficient is recomputed from the summed columns rather than from
        ' the rows' own ratios.
        fgResult(totalRow, colDef.coefRemise) = CDbl(fgResult(totalRow, colDef.remise)) / (CDbl(fgResult(totalRow, colDef.remise)) + CDbl(fgResult(totalRow, colDef.CA)))
    End Sub

    ''' <summary>
    ''' Opens the detail dialog for the clicked seller, passing its id, a period type derived from
    ''' the range length, its name, a "start au end" label and the real-sales flag.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(gridRow As Row)
        ucDateSel.Store()
        Using frmSyntCADet As frmSyntCAVendeurDetail = New frmSyntCAVendeurDetail
            frmSyntCADet.ShowDialog(gridRow(colDef.idVendeur), CalculeTypePeriode, gridRow(colDef.nomVendeur), ucDateSel.StartDateStr & " au " & ucDateSel.EndDateStr, rbReel.Checked)
        End Using
    End Sub

    ''' <summary>
    ''' Maps the day count between the dates: 0–31 gives eMois, 32–365 gives eAnnee, over 365 gives
    ''' eMultipleAnnee. For example, 1 January to 31 March is 89 days, so eAnnee. A negative span
    ''' matches no branch and returns the enum's default value.
    ''' </summary>
    Private Function CalculeTypePeriode() As TypePeriodeEnum
        Dim periodeDiff As TimeSpan
        Dim DateFin As Date = ucDateSel.EndDate
        Dim nbrJours As Integer

        periodeDiff = DateFin.Subtract(ucDateSel.StartDate)
        nbrJours = periodeDiff.Days
        If nbrJours >= 0 And nbrJours <= 31 Then
            Return TypePeriodeEnum.eMois
        ElseIf nbrJours >= 32 And nbrJours <= 365 Then
            Return TypePeriodeEnum.eAnnee
        ElseIf nbrJours > 365 Then
            Return TypePeriodeEnum.eMultipleAnnee
        End If
    End Function

    Protected Overrides Sub PrepareHeaders()
        SetDefaultHeaderTable(ucDateSel)
    End Sub

    ''' <summary>
    ''' Appends a printed note after the grid stating which sales the pieces-per-sale and basket
    ''' figures are based on.
    ''' </summary>
    Protected Overrides Sub PostPrintGrid()
        cp.NewLine()
        If rbReel.Checked Then
            cp.AddText("ATTENTION ! LE NBR PCE/VTE ET LE PANIER MOYEN SONT CALCULES SUR LES VENTES REELLES (A L'EXCLUSION DES ECHANGES,ACOMPTES,..)")
        Else
            cp.AddText("ATTENTION ! LE NBR PCE/VTE ET LE PANIER MOYEN SONT CALCULES SUR TOUTES LES VENTES (Y COMPRIS LES ECHANGES,ACOMPTES,..)")
        End If
    End Sub


    Private Sub ucDateSel_ValueChanged(sender As Object, e As EventArgs) Handles ucDateSel.ValueChanged
        ' A new range makes the displayed rows stale, so the action buttons are turned off.
        EnableActionButtons(False)
    End Sub

    Private Sub rbReel_CheckedChanged(sender As Object, e As EventArgs) Handles rbReel.CheckedChanged
        ' Skipped during form setup; PrepareGrid applies the visibility then. Only visibility
        ' changes here, and pourcCA keeps its value from the last ComputeTotal.
        If initializingForm Then Return
        MajGridTypeVente()
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        ' Persists the active-sellers checkbox; LoadDialogOptions restores it, unchecked by
        ' default.
        gDialogOptMgr.SetOption(Me, chkAfficherUniquementLesVendeursActifs)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkAfficherUniquementLesVendeursActifs, False)
    End Sub


    Private Sub DSSynthCAVendeur_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSSynthCAVendeur.BeforeFill
        ' Adds an "actif = 1" condition on the view's table before each fill when only active
        ' sellers are wanted.
        If chkAfficherUniquementLesVendeursActifs.Checked Then
            e.Filter.Add(New C1.Data.FilterCondition(DSSynthCAVendeur, dvSynthCAVendeur.TableViewName, "actif = 1"))
        End If
    End Sub

End Class
