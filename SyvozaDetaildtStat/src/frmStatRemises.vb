Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports C1.Win.C1FlexGrid


''' <summary>
''' Reports, for each product model, how much was sold at the regular price and how much at a
''' discount over the chosen date range and product filter, and what the discounts cost. The
''' constructor swaps in a product filter control and sets up the grid layout. PreProcessSearch
''' decides whether the model-level search runs. FillGrid loads the matching models through
''' DSRechMod, whose BeforeFill applies the filter, then runs one stored procedure per model and
''' adds a row only for models with sales. ComputeTotal then recomputes the ratio and average
''' columns of the total row from its totalled quantities and amounts, and ZoomGrid opens the detail
''' for one model.
''' </summary>
Public Class frmStatRemises

    ''' <summary>
    ''' Grid column indexes. Their order must match the myColList entries one to one, and lastCol
    ''' equals the number of described columns (14).
    ''' </summary>
    Private Enum colDef
        fourn
        cat
        scat
        model
        qttSansRemise
        qttAvecRemise
        pQttRemise
        pvmSansRemise
        pvmAvecRemise
        pPVMRemise
        pvtAuPV
        pvtIncluantRemise
        coutRemise
        idMod
        lastCol
    End Enum

    ''' <summary>
    ''' The entries follow the colDef order. The captions "Actuel", "Remisé" and "% remise" repeat
    ''' because each group of three (quantity, average price, total) gets its own title in
    ''' PrepareGrid's first header row.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc)(New cGridColDesc() {
        New cGridColDesc("Fournisseur", cGridColDesc.gridColType.col_STRING),
        New cGridColDesc("Catégorie", cGridColDesc.gridColType.col_STRING),
        New cGridColDesc("Sous catégorie", cGridColDesc.gridColType.col_STRING),
        New cGridColDesc("Modèle", cGridColDesc.gridColType.col_STRING),
        New cGridColDesc("Actuel", cGridColDesc.gridColType.col_Numeric, 2),
        New cGridColDesc("Remisé", cGridColDesc.gridColType.col_Numeric, 2),
        New cGridColDesc("% remise", cGridColDesc.gridColType.col_Percent1),
        New cGridColDesc("Actuel", cGridColDesc.gridColType.col_Currency),
        New cGridColDesc("Remisé", cGridColDesc.gridColType.col_Currency),
        New cGridColDesc("% remise", cGridColDesc.gridColType.col_Percent1),
        New cGridColDesc("En P.V.", cGridColDesc.gridColType.col_Currency, 2),
        New cGridColDesc("Avec remise", cGridColDesc.gridColType.col_Currency, 2),
        New cGridColDesc("Coût remise", cGridColDesc.gridColType.col_Currency, 2),
        New cGridColDesc("idMod", cGridColDesc.gridColType.col_NUMBER, 1)
    })

    Public Sub New()
        InitializeComponent()

        ' Only at run time is the designer-placed filter removed from szDialog and replaced by a
        ' quick or full filter, built from the old control and added back. The workstation setting
        ' picks which one.
        If Not MyBase.DesignMode Then
            szDialog.Controls.Remove(UcProdFilter1)
            If slBase.defs.MyPoste.LoadSimpleProductFilter Then
                UcProdFilter1 = New Syvoza.slStVt.ucProdFilterQuick(UcProdFilter1)
            Else
                UcProdFilter1 = New Syvoza.slStVt.ucProdFilter(UcProdFilter1)
            End If
            szDialog.Controls.Add(UcProdFilter1)
        End If
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid


        Me.ColList = myColList
        ' Two fixed rows leave room for the group titles that PrepareGrid writes in row 0. Sorting
        ' is limited to the designation columns, from fourn through model.
        fixedRows = 2
        firstSortCol = colDef.fourn
        lastSortCol = colDef.model

        UcProdFilter1.AllowZeroBarCode = False
        RequiredAccess = UserAccess.cDetail
    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        UcProdFilter1.Init(False)
        fgResult.SubtotalPosition = SubtotalPositionEnum.AboveData
        SetIcon(My.Resources.StatVRemises_16)
    End Sub

#Region "Overridable Methods implementation"
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        ' Row 0 gets merged, centred, bold group labels over columns 0-3, 4-6, 7-9 and 10-12; the
        ' idMod column gets none. Each range is given the same Data in every cell, so the merging
        ' joins them into one label.
        Dim rh As Row = fgResult.Rows(0)
        Dim cr As CellRange

        rh.AllowMerging = True
        rh.TextAlign = TextAlignEnum.CenterCenter
        rh.Style.Font = New Font(rh.Style.Font, FontStyle.Bold)

        cr = fgResult.GetCellRange(0, 0, 0, 3)
        cr.Data = "Désignation"
        cr = fgResult.GetCellRange(0, 4, 0, 6)
        cr.Data = "Qte. vendue en P.V."
        cr = fgResult.GetCellRange(0, 7, 0, 9)
        cr.Data = "Prix vente moyen"
        cr = fgResult.GetCellRange(0, 10, 0, 12)
        cr.Data = "Total"

        ' The supplier column is hidden for users who hold the cSpecifPrixArtFact right.
        fgResult.Cols(colDef.fourn).Visible = Not gAdminOptMgr.HasRight(PosteAccess.cSpecifPrixArtFact)

        fgResult.AutoSizeCols()
    End Sub


    'Effectue les controles pour éviter de rechercher un resultat pour rien
    Protected Overloads Overrides Function PreProcessSearch() As Boolean
        ' IdArt -2 is reported as a bad barcode format and blocks the search. IdArt -1 lets the
        ' model search go on. Any other value is a single article: its detail form opens directly,
        ' after the date range is stored, and the grid search is skipped by returning False.
        Dim searchOK As Boolean

        Select Case UcProdFilter1.IdArt
            Case -2
                SyvozaMessage.Show("Format de code barre erroné",
                                        "Erreur",
                                        SyvozaMessageBoxButtons.cOK,
                                        MessageBoxIcon.Error)
                searchOK = False
            Case -1
                searchOK = True
            Case Else
                UcDateRange1.Store()
                Using f As New frmStatRemisesArt

                    f.ShowDialog(UcProdFilter1.IdArt)
                End Using
                searchOK = False
        End Select

        Return searchOK
    End Function


    'ajoute les lignes dans la grille et lance la recherche
    Protected Overrides Function FillGrid() As Integer
        Dim rhd As C1.Data.C1DataRow
        Dim r As Row
        Dim nCount As Integer
        Dim pvtAvecRemise, pvtSansRemise, pvm As Double
        Dim qttTotale As Decimal

        ' The date range is stored before the model list is filled. If no model matches, the
        ' search ends and 0 rows are reported.
        UcDateRange1.Store()
        BeginDatabaseSearch()
        DSRechMod.Clear()

        DSRechMod.Fill()

        If dvRechMod.Count = 0 Then
            EndDatabaseSearch()
            Return 0
        End If

        EndDatabaseSearch()
        nCount = 0

        ' One procedure object serves every model. The parameters are declared once, only idMod
        ' changes in each loop, and the outputs are read after each Exec.
        Using proc As New cProcExec("StatRemisesModeleArt")

            proc.AddParam("idMod", 0)
            proc.AddParam("qttAvecRemise", 0D, ParameterDirection.Output)
            proc.AddParam("qttSansRemise", 0D, ParameterDirection.Output)
            proc.AddParam("PVTAvecRemise", 0D, ParameterDirection.Output)
            proc.AddParam("PVTSansRemise", 0D, ParameterDirection.Output)
            proc.AddParam("PVTNormal", 0D, ParameterDirection.Output)
            proc.AddParam("pvm", 0D, ParameterDirection.Output)

            For i As Integer = 0 To dvRechMod.Count - 1
                ' The progress fraction goes from 0 up to just below 1.
                StepProgressBar(i / dvRechMod.Count)

                rhd = dvRechMod(i)

                proc.ChangeParamValue("idMod", rhd("idMod"))
                proc.Exec()

                ' Models with no quantity sold either way get no row, so nCount counts only the
                ' rows added.
                If proc.DecParamValue("qttAvecRemise") <> 0 OrElse proc.DecParamValue("qttSansRemise") <> 0 Then
                    r = fgResult.Rows.Add
                    nCount += 1

                    With r
                        .Item(colDef.fourn) = rhd("nomFourn")
                        .Item(colDef.model) = rhd("nomMod")
                        .Item(colDef.cat) = rhd("nomCat")
                        .Item(colDef.scat) = rhd("nomSCat")
                        .Item(colDef.idMod) = rhd("idMod")
                        .Item(colDef.qttAvecRemise) = proc.DecParamValue("qttAvecRemise")
                        .Item(colDef.qttSansRemise) = proc.DecParamValue("qttSansRemise")

                        qttTotale = proc.DecParamValue("qttAvecRemise") + proc.DecParamValue("qttSansRemise")

                        pvtSansRemise = proc.DblParamValue("PVTSansRemise")
                        pvtAvecRemise = proc.DblParamValue("PVTAvecRemise")
                        pvm = proc.DblParamValue("PVTNormal")

                        ' The variable pvm here holds PVTNormal, the discounted sales valued at
                        ' the normal price. For example, with PVTSansRemise 100, PVTAvecRemise 80
                        ' and PVTNormal 100, the row shows En P.V. 200, Avec remise 180 and a
                        ' discount cost of 20.
                        .Item(colDef.pvtAuPV) = pvtSansRemise + pvm
                        .Item(colDef.pvtIncluantRemise) = pvtSansRemise + pvtAvecRemise
                        .Item(colDef.coutRemise) = pvm - pvtAvecRemise

                        ' With zero total quantity, the procedure's own pvm output fills both
                        ' average prices. Otherwise, continuing the example with quantities 5 and
                        ' 5, pQttRemise is 0.5, pvmSansRemise is 200/10 = 20 and pvmAvecRemise is
                        ' 180/10 = 18.
                        If qttTotale = 0 Then
                            .Item(colDef.pQttRemise) = 0
                            .Item(colDef.pvmSansRemise) = proc.DblParamValue("pvm")
                            .Item(colDef.pvmAvecRemise) = proc.DblParamValue("pvm")
                        Else
                            .Item(colDef.pQttRemise) = proc.DecParamValue("qttAvecRemise") / qttTotale
                            .Item(colDef.pvmSansRemise) = (pvtSansRemise + pvm) / CDec(qttTotale)
                            .Item(colDef.pvmAvecRemise) = (pvtSansRemise + pvtAvecRemise) / CDec(qttTotale)
                        End If

                        ' Continuing the example, pPVMRemise = 1 - 18/20 = 0.1. The zero check
                        ' avoids dividing by a zero average.
                        If CDbl(.Item(colDef.pvmSansRemise)) = 0 Then
                            .Item(colDef.pPVMRemise) = 0
                        Else
                            .Item(colDef.pPVMRemise) = 1 - (CDbl(.Item(colDef.pvmAvecRemise)) / CDbl(.Item(colDef.pvmSansRemise)))
                        End If
                    End With
                End If
            Next
        End Using

        Return nCount
    End Function


    ''' <summary>
    ''' The base method builds the total row at totalRow first. This override then derives the
    ''' ratios and averages from that row's totalled quantities and amounts, overwriting the values
    ''' already there.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        Dim r As Row

        MyBase.ComputeTotal(clearGrid)
        r = fgResult.Rows(totalRow)

        ' When the total quantity is zero, the average prices are set to an empty string. The
        ' IsNumeric test below then catches them and sets the percentage to 0.
        If CDec(r(colDef.qttSansRemise)) + CDec(r(colDef.qttAvecRemise)) = 0 Then
            r.Item(colDef.pQttRemise) = 0
            r.Item(colDef.pvmSansRemise) = ""
            r.Item(colDef.pvmAvecRemise) = ""
        Else
            r.Item(colDef.pQttRemise) = CDec(r.Item(colDef.qttAvecRemise)) / (CDec(r.Item(colDef.qttSansRemise)) + CDec(r.Item(colDef.qttAvecRemise)))
            r.Item(colDef.pvmSansRemise) = CDbl(r.Item(colDef.pvtAuPV)) / (CDec(r.Item(colDef.qttSansRemise)) + CDec(r.Item(colDef.qttAvecRemise)))
            r.Item(colDef.pvmAvecRemise) = CDec(r.Item(colDef.pvtIncluantRemise)) / (CDec(r.Item(colDef.qttSansRemise)) + CDec(r.Item(colDef.qttAvecRemise)))
        End If

        If Not IsNumeric(r.Item(colDef.pvmSansRemise)) OrElse CDbl(r.Item(colDef.pvmSansRemise)) = 0 Then
            r.Item(colDef.pPVMRemise) = 0
        Else
            r.Item(colDef.pPVMRemise) = 1 - CDbl(r.Item(colDef.pvmAvecRemise)) / CDbl(r.Item(colDef.pvmSansRemise))
        End If
    End Sub

    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        ' Opens the consult form for the model whose idMod is in the grid's current row, using the
        ' same date range, the remises statistic type and the current store selection.
        Using f As New frmStatConsult
            f.SetModelData(CInt(fgResult(fgResult.Row, colDef.idMod)), -1, 0, 0, 0)
            f.SetDateInfo(Nothing, Me.UcDateRange1)
            f.ShowDialog(TypeStatEnum.cRemises, gMagSelector.AllElemSelected)
        End Using
    End Sub

    'Prepare le filtre sur les produits pour l'affichage
    Protected Overrides Sub PrepareHeaders()
        ' The default header carries the date range. The product filter header is added only when
        ' a filter is active.
        SetDefaultHeaderTable(Me.UcDateRange1)

        If UcProdFilter1.HasFilter Then
            filterTable = UcProdFilter1.GetFilterHeader(cp)
        End If

    End Sub
#End Region

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        ' Changing the filter disables the action buttons until a new search has run.
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FindArt(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FindArt
        ProcessStartSearch()
    End Sub

    ''' <summary>
    ''' A filter condition is added to the model view only when the filter text is not empty. With
    ''' an empty filter, the fill has no added condition.
    ''' </summary>
    Private Sub DSRechMod_BeforeFill(ByVal sender As Object, e As C1.Data.FillEventArgs) Handles DSRechMod.BeforeFill
        Dim filter As String

        filter = UcProdFilter1.Filter
        If filter.Length <> 0 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechMod, dvRechMod.TableViewName, filter))
        End If
    End Sub
End Class
