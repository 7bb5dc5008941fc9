' This partial form class prints the statistics search results and wires the form's option
' controls. A grid print can temporarily add model images. A detail print instead renders one
' statistics control per model row. The printing overrides all branch on `printingDetail`, which
' the F6 key and the detail button set only for the duration of `ProcessPrintGrid`. `PrintDetails`
' sets `_idModPrint` and `_currentZoomDv` before each `DSZoomStat.Fill`, and
' `DSZoomStat_BeforeFill` reads those two fields to build its filters, so they must be assigned
' before every fill. Column-group choices live in `_colGroupValues`, keyed by `ColMenu`; they are
' persisted by the save/load option methods and applied through `PrepareGrid2`.
Imports System.IO

Imports C1.Win.C1FlexGrid
Imports C1.C1Preview
Imports System.Threading
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports C1.Data

Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slStVt
Imports Syvoza.slBons
Imports Syvoza.slBaseGrid

Imports Syvoza.Detail.dtStat.EStats

Partial Public Class frmStatRecherche
    Inherits frmBaseRech

    Private Sub frmS_CancelPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmS.CancelPressed
        _SearchCancel = True
    End Sub

#Region "Printing"

    ''' <summary>
    ''' Builds one semicolon-separated line from grid row i. Column 3 is included only when visible,
    ''' so the field count varies. Column 6 is written before columns 4 and 5. Column 10 becomes an
    ''' empty field when Nothing. The three type-specific columns are 20, 21, 14 for purchases and
    ''' 27, 28, 16 otherwise. One quantity per store in magList order comes next, then ref last.
    ''' </summary>
    Private Function GetArtLine(ByVal i As Integer, ByVal artQttList As List(Of ArtResult), ByVal magList As List(Of Integer), ByVal obs As String, ByVal ref As String) As String
        Dim col As Integer
        Dim resArt As ArtResult
        Dim gridRow As Row
        Dim sSep As New cStringSeparator(";")

        gridRow = fgResult.Rows(i)
        sSep.AddElement(gridRow(0))
        sSep.AddElement(gridRow(1))
        If ColList(3).Visible Then
            sSep.AddElement(gridRow(3))
        End If
        sSep.AddElement(gridRow(6))
        sSep.AddElement(gridRow(4))
        sSep.AddElement(gridRow(5))
        sSep.AddElement(gridRow(7))
        sSep.AddElement(gridRow(8))

        sSep.AddElement(obs)

        If gridRow(10) Is Nothing Then
            sSep.AddElement("")
        Else
            sSep.AddElement(gridRow(10))
        End If

        sSep.AddElement(gridRow(17))
        If _typeStat = TypeStatEnum.Achat Then
            sSep.AddElement(gridRow(20))
            sSep.AddElement(gridRow(21))
            sSep.AddElement(gridRow(14))
        Else
            sSep.AddElement(gridRow(27))
            sSep.AddElement(gridRow(28))
            sSep.AddElement(gridRow(16))
        End If

        For Each col In magList
            ' The lambda captures this per-iteration copy rather than the loop variable col
            ' declared outside the loop.
            Dim lcol As Integer = col
            ' Only the first match per store is used. Example: magList {3, 5} with a single
            ' ArtResult for idMag 5 and quantite 2 yields the fields "0;2" before ref.
            resArt = artQttList.FirstOrDefault(Function(e) e.idMag = lcol)
            If resArt Is Nothing Then
                sSep.AddElement(0)
            Else
                sSep.AddElement(resArt.quantite)
            End If
        Next
        sSep.AddElement(ref)

        Return sSep.Build
    End Function

    ''' <summary>
    ''' Plain holder for a stock row, keyed by id and store (idMag), with a quantity and two decimal
    ''' amounts.
    ''' </summary>
    Private Class StockResult
        Public id As Long
        Public qtt As Decimal
        Public pat As Decimal
        Public pvt As Decimal
        Public idMag As Integer
    End Class

    ''' <summary>
    ''' Quantity of one article in one store; GetArtLine matches these to the store list by idMag.
    ''' </summary>
    Private Class ArtResult
        Public idArt As Long
        Public idMag As Integer
        Public quantite As Decimal
    End Class

    ''' <summary>
    ''' Runs only for a cumulated, non-detail print when the station allows images, and before the
    ''' base preparation. It doubles every data row's height, shows column 2, and puts a square
    ''' thumbnail of the row's model image in that cell. EndProcessPrintGrid undoes the height and
    ''' column change under the same condition.
    ''' </summary>
    Protected Overrides Sub PrepareGridForPrint()
        Dim newRowHeight As Integer
        ' We enlarge the rows to display images
        If Not printingDetail AndAlso Not chkNoCumul.Checked AndAlso MyPoste.PrintImages Then
            ' The new height comes from the first data row only. Example: 20 becomes 40 for every
            ' row, and each image is resized to 40 by 40.
            newRowHeight = fgResult.Rows(firstDataRow).HeightDisplay * 2
            Using frm As New frmStatus
                frm.ShowProgress = True
                frm.AllowCancel = False
                frm.AllowClose = False
                frm.DisplayImage = frmStatus.StatusImageEnum.Printing
                frm.Show("Impression en cours avec les images ...")
                fgResult.BeginUpdate()
                Using dc As New dcStatsDataContext(gDBConfigMgr.cxString)
                    Dim smallImageFile As String
                    Dim idMod As Integer

                    fgResult.Cols(2).Visible = True
                    For i As Integer = firstDataRow To lastDataRow
                        ' Percentage relative to lastDataRow, not to the row count. Example: i = 5
                        ' with lastDataRow = 10 gives 50.
                        frm.Progress = (i / lastDataRow) * 100
                        fgResult.Rows(i).HeightDisplay = newRowHeight
                        ' Column 39 holds the model id; the detail print reads the same column.
                        idMod = fgResult(i, 39)
                        ' First throws if no Model row has this id. The call sits outside the Try
                        ' below, so such an exception leaves the loop.
                        smallImageFile = dc.Model.Where(Function(m) m.id = idMod).Select(Function(m) m.imageFile).First()
                        smallImageFile = ImageDirectory & "\" & smallImageFile
                        If IO.File.Exists(smallImageFile) Then
                            ' A file that cannot be loaded or resized leaves the cell without an
                            ' image, and the loop moves on.
                            Try
                                Dim img As Image
                                Dim bmp As New Bitmap(smallImageFile)
                                img = bmp
                                fgResult.SetCellImage(i, 2, cTools.ResizeImage(img, newRowHeight, newRowHeight, True))
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End Using
                fgResult.EndUpdate()
                frm.Hide()
            End Using
        End If
        MyBase.PrepareGridForPrint()
    End Sub

    Protected Overrides Sub EndProcessPrintGrid()
        Dim newRowHeight As Integer

        If Not printingDetail AndAlso Not chkNoCumul.Checked AndAlso MyPoste.PrintImages Then
            ' Halves the doubled height. CInt rounds the result, so 40 returns to 20.
            newRowHeight = CInt(fgResult.Rows(firstDataRow).HeightDisplay / 2)
            fgResult.BeginUpdate()
            fgResult.Cols(2).Visible = False
            For i As Integer = firstDataRow To lastDataRow
                fgResult.Rows(i).HeightDisplay = newRowHeight
            Next
            fgResult.EndUpdate()
        End If
        MyBase.EndProcessPrintGrid()
    End Sub

    ''' <summary>
    ''' Row 0 holds the date range or ranges for the statistic type. For sales, row 1 shows the
    ''' seller, and a selected client overwrites that same cell. The group/range filter text and the
    ''' store selector title each go into the row at index Rows.Count, just past the last filled
    ''' row.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()

        headerTable = cp.PrepareHeaderTable
        Select Case _typeStat
            Case TypeStatEnum.Achat
                headerTable.Cells(0, 0).Text = "Plage de date: " & ucDateASel.StartDateStr & " au " & ucDateASel.EndDateStr
            Case TypeStatEnum.Vente
                headerTable.Cells(0, 0).Text = "Plage de date: " & ucDateVSel.StartDateStr & " au " & ucDateVSel.EndDateStr
                If _idVendeur <> -1 Then
                    headerTable.Cells(1, 0).Text = "Vendeur: " & lblVendeur.Text
                End If
                If _idClient <> -1 Then
                    headerTable.Cells(1, 0).Text = "Client: " & _lstClient(_idClient)
                End If
            Case TypeStatEnum.AchatVente, TypeStatEnum.VenteAchat
                headerTable.Cells(0, 0).Text = "Plage de date des achats: " & ucDateASel.StartDateStr & " au " & ucDateASel.EndDateStr
                headerTable.Cells(1, 0).Text = "Plage de date des ventes: " & ucDateVSel.StartDateStr & " au " & ucDateVSel.EndDateStr
        End Select

        If UcGCFilter1.Visible Then
            headerTable.Cells(headerTable.Rows.Count, 0).Text = UcGCFilter1.GetPrintableText
        End If

        cp.AddTableText(headerTable, headerTable.Rows.Count, 0, gMagSelector.Title, CGridPrinter.PrintStyleEnum.Small, True)
        ' filterTable is assigned only when the product filter is active; otherwise it keeps
        ' whatever value it already had.
        If UcProdFilter1.HasFilter Then
            filterTable = UcProdFilter1.GetFilterHeader(cp)
        End If
    End Sub

    ''' <summary>
    ''' Composes the report title from the print kind and the statistic type. Example: grid print,
    ''' column 17 visible, AchatVente gives "Edition des statistiques achat/vente/stock sur la base
    ''' des achats". _printCompare is set from the detail options in PrintDetails.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Dim statType2 As String = ""
        Dim statType As String

        If printingDetail Then
            If _printCompare Then
                statType = "Comparaison"
                statType2 = "/stock"
            Else
                statType = "Détail"
                statType2 = ""
            End If
        Else
            statType = "Edition"
            If fgResult.Cols(17).Visible Then
                statType2 = "/stock"
            End If
        End If

        Select Case _typeStat
            Case TypeStatEnum.Achat
                Return statType & " des statistiques achat" & statType2
            Case TypeStatEnum.Vente
                Return statType & " des statistiques vente" & statType2
            Case TypeStatEnum.AchatVente
                Return statType & " des statistiques achat/vente" & statType2 & " sur la base des achats"
            Case TypeStatEnum.VenteAchat
                Return statType & " des statistiques vente/achat" & statType2 & " sur la base des ventes"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Shows the option dialog only for detail prints; grid prints return True without a dialog.
    ''' Cancelling clears printingDetail and returns False; OK copies the chosen orientation into
    ''' printOptions.
    ''' </summary>
    Protected Overrides Function DisplayPrintOptionDialog() As Boolean
        Dim res As Boolean
        If printingDetail Then
            Using frm As New frmPrintStatDetOpt
                Dim dr As DialogResult = frm.ShowDialog(_typeStat, True, _printDetailOpt)
                If dr = DialogResult.OK Then
                    printOptions.orientation = _printDetailOpt.printOrientation
                    res = True
                Else
                    printingDetail = False
                    res = False
                End If
            End Using
            Return res
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Declared WithEvents so that ucStat_PrintingCTLHeader follows whichever instance PrintDetails
    ''' last created.
    ''' </summary>
    Private WithEvents ucStat As ucCTLStat

    ''' <summary>
    ''' Walks the data rows and skips tree node rows. For each model row it refills the zoom views
    ''' and prints a freshly built ucCTLStat into cp. Progress and abort go through the
    ''' IProgressCallback passed as status.
    ''' </summary>
    Protected Overrides Sub PrintDetails(ByVal status As Object)
        Dim sts As IProgressCallback = CType(status, IProgressCallback)
        Dim i As Integer
        Dim withStock As Boolean

        ' Single-element array reused for every Fill call, each time holding the current view's
        ' name.
        Dim viewName() As String = {""}

        printOptions.docTitle = "Impression des statistiques détaillées"
        printOptions.singleCTL = False
        printOptions.orientation = _printDetailOpt.printOrientation

        _printCompare = _printDetailOpt.compare
        ' Compare mode forces expandCTL off; the expandMag choice is then passed to SetCompareMode
        ' instead.
        If _printCompare Then
            printOptions.expandCTL = False
        Else
            printOptions.expandCTL = _printDetailOpt.expandMag
        End If

        Try

            sts.Begin(firstDataRow, lastDataRow)

            cp.NewLine(2)
            Select Case _typeStat
                Case TypeStatEnum.Vente, TypeStatEnum.VenteAchat
                    cp.AddText("Détail des modèles pour les couleurs vendues.", CGridPrinter.PrintStyleEnum.Heading2, True)
                Case TypeStatEnum.Achat, TypeStatEnum.AchatVente
                    cp.AddText("Détail des modèles pour les couleurs achetées.", CGridPrinter.PrintStyleEnum.Heading2, True)
            End Select
            cp.NewLine()
            For i = firstDataRow To lastDataRow
                ' Exit Sub still runs the Finally block, so sts.End is called.
                If sts.IsAborting Then Exit Sub
                sts.SetText("Impression modèle: " & fgResult(i, 6))
                sts.StepTo(i)
                ' Yields the rest of the time slice to other threads between rows.
                Thread.Sleep(0)
                If Not fgResult.Rows(i).IsNode Then


                    ' Must be set before the fills below, because DSZoomStat_BeforeFill filters on
                    ' it and ucStat_PrintingCTLHeader prints its header.
                    _idModPrint = fgResult(i, 39)

                    ' Fill Stock Data
                    If fgResult.Cols(17).Visible Then
                        _currentZoomDv = dvZoomStock
                        viewName(0) = _currentZoomDv.TableViewName
                        ' DSZoomStat is cleared only here, before the stock fill. The purchase and
                        ' sales fills that follow add to it.
                        DSZoomStat.Clear()
                        DSZoomStat.Fill(viewName)
                    End If

                    ' Fill Achat Data
                    If _typeStat <> TypeStatEnum.Vente Then
                        _currentZoomDv = dvZoomStatA
                        viewName(0) = _currentZoomDv.TableViewName
                        ucDateASel.Store()
                        DSZoomStat.Fill(viewName)
                    End If

                    ' Fill Vente data
                    If _typeStat <> TypeStatEnum.Achat Then
                        ' The seller-specific view is chosen when a seller is set;
                        ' DSZoomStat_BeforeFill adds the idVendeur condition only for that view.
                        If _idVendeur <> -1 Then
                            _currentZoomDv = dvZoomStatVVendeur
                        Else
                            _currentZoomDv = dvZoomStatV
                        End If
                        viewName(0) = _currentZoomDv.TableViewName
                        ucDateVSel.Store()
                        DSZoomStat.Fill(viewName)
                    End If

                    ucStat = New ucCTLStat
                    ucStat.SetPrintMode(printOptions)
                    ' The third view is whichever was filled last. For purchase-only statistics it
                    ' is dvZoomStatA; otherwise it is one of the two sales views.
                    ucStat.SetDVData(dvZoomStock, dvZoomStatA, _currentZoomDv)
                    ucStat.SetData(_typeStat, _idModPrint, True)
                    ucStat.RefreshControlModel(withStock, False)
                    If _printDetailOpt.compare Then
                        ucStat.SetCompareMode(_printDetailOpt.expandMag)
                    End If
                    ucStat.PrintControl(cp)
                End If

            Next

        Catch ex As ThreadAbortException
        Catch ex As ThreadInterruptedException
        Finally
            If Not sts Is Nothing Then
                sts.End()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Prints the model header for the row currently being printed.
    ''' </summary>
    Private Sub ucStat_PrintingCTLHeader(ByVal sender As Object, ByVal e As Syvoza.slStVt.PrintCTLHeaderEventArgs) Handles ucStat.PrintingCTLHeader
        ucStat.PrintModeleHeader(_idModPrint)
    End Sub

#End Region

    ''' <summary>
    ''' Sets tooltips only over header row 1. Columns 19 to 22, like unlisted columns, leave the
    ''' current tooltip unchanged.
    ''' </summary>
    Protected Overrides Sub MouseEnterCell(ByVal row As Integer, ByVal col As Integer)
        If row = 1 Then
            Select Case col
                Case 19, 20, 21, 22
                Case 36
                    tTip.SetToolTip(fgResult, "Date de dernière vente sur la période de vente")
                Case 35
                    tTip.SetToolTip(fgResult, "Date de première vente sur la période de vente")
                Case 18
                    tTip.SetToolTip(fgResult, "Nombre de semaines prévisionelles de stocks, basé sur les ventes de la période de vente")
                Case 26
                    tTip.SetToolTip(fgResult, "Dernière quantité reçue sur la période d'achat")
                Case 25
                    tTip.SetToolTip(fgResult, "Date de dernier achat sur la période d'achat")
                Case 24
                    tTip.SetToolTip(fgResult, "Date de premier achat sur la période d'achat")
                Case 23
                    tTip.SetToolTip(fgResult, "Marge calculée sur la période d'achat")
                Case 30
                    tTip.SetToolTip(fgResult, "Marge calculée sur la période de vente")
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Records the column-group toggle and rebuilds the grid so the group shows or hides.
    ''' </summary>
    Protected Overrides Sub ColMenuPressed(tag As Integer, isPressed As Boolean)
        _colGroupValues(tag) = isPressed
        PrepareGrid2()
    End Sub

#Region "Element Changed"

    ''' <summary>
    ''' For sales statistics, a change of element resets the seller filter to all sellers before the
    ''' base handling.
    ''' </summary>
    Protected Overrides Sub OnElemChanged()
        If _typeStat = TypeStatEnum.Vente Then
            _idVendeur = -1
            lblVendeur.Text = "Tous vendeurs"
            UpdateVendeurVisibility()
        End If
        MyBase.OnElemChanged()
    End Sub

#End Region

    ''' <summary>
    ''' F6 repeats the detail-print button, with Shift passed through. The key is marked handled
    ''' even when the button is disabled.
    ''' </summary>
    Private Sub frmStatRecherche_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F6 Then
            If btPrintDetail.Enabled Then
                printingDetail = True
                btPrint.Select()
                ProcessPrintGrid(e.Shift)
                fgResult.Select()
                printingDetail = False
            End If
            e.Handled = True
        End If

    End Sub

    Private Sub btPrintDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintDetail.Click
        printingDetail = True
        ' Shift is read at click time; printingDetail is true only while ProcessPrintGrid runs.
        ProcessPrintGrid((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
        printingDetail = False
    End Sub

    ''' <summary>
    ''' Changes to either date range or to the product filter call EnableActionButtons(False),
    ''' because the grid was built with the previous criteria.
    ''' </summary>
    Private Sub ucDateASel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateASel.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub ucDateVSel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateVSel.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' The filter's article lookup starts a new search directly.
    ''' </summary>
    Private Sub UcProdFilter1_FindArt(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FindArt
        ProcessStartSearch()
    End Sub

    Private Sub btVendeur_Click(sender As Object, e As EventArgs) Handles btVendeur.Click
        SelectVendeur()
    End Sub

    Private Sub btClient_Click(sender As Object, e As EventArgs) Handles btClient.Click
        SelectClient()
    End Sub

    ''' <summary>
    ''' Menus 1 and 2 exist only in non-cumulated mode and are hidden again when cumulation returns.
    ''' </summary>
    Private Sub chkNoCumul_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNoCumul.CheckedChanged
        If chkNoCumul.Checked Then
            AddCustomMenu(1, "Exporter en PHL", Nothing)
            AddCustomMenu(2, "Export détail magasins", Nothing)
        Else
            HideCustomMenu(1)
            HideCustomMenu(2)
        End If
    End Sub

    ''' <summary>
    ''' The store column is looked up by its name, "Magasin".
    ''' </summary>
    Private Sub chkDetailMag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDetailMag.CheckedChanged
        fgResult.Cols("Magasin").Visible = chkDetailMag.Checked
    End Sub

    Private Sub btPostFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPostFilter.Click
        PostFilter()
    End Sub

    ''' <summary>
    ''' Skips regrouping while initializingForm is set.
    ''' </summary>
    Private Sub cbGroupement_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupement.SelectedIndexChanged
        If Not initializingForm Then
            ChangeGroupingOrder()
        End If
    End Sub

    ''' <summary>
    ''' In tree mode, grouping node rows cannot be edited.
    ''' </summary>
    Private Sub fgResult_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.StartEdit
        If isTreeMode AndAlso fgResult.Rows(e.Row).IsNode Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Unsold articles force non-cumulated mode without store detail, with the filter in Gamme
    ''' mode. It locks those controls and enables only the with-stock sub-option. Unchecking unlocks
    ''' the controls but does not restore their earlier values.
    ''' </summary>
    Private Sub chkArticlesNonVendus_CheckedChanged(sender As Object, e As EventArgs) Handles chkArticlesNonVendus.CheckedChanged
        If chkArticlesNonVendus.Checked Then
            chkNoCumul.Checked = True
            chkDetailMag.Checked = False
            chkNoCumul.Enabled = False
            chkDetailMag.Enabled = False
            UcGCFilter1.SelectedMode = GCFilterMode.Gamme
            UcGCFilter1.Enabled = False
            chkArticlesNonVendusAvecStocks.Enabled = True
        Else
            chkNoCumul.Enabled = True
            chkDetailMag.Enabled = True
            UcGCFilter1.Enabled = True
            chkArticlesNonVendusAvecStocks.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds conditions to the search view before each fill. The product filter text is added when
    ''' it is non-empty, since any nonzero Length converts to True. Then the seller and client ids
    ''' are added. Example: _idVendeur = 12 adds "idVendeur = 12".
    ''' </summary>
    Private Sub DSRechStat_BeforeFill(sender As Object, e As FillEventArgs) Handles DSRechStat.BeforeFill
        Dim flt As String = UcProdFilter1.Filter
        If flt.Length Then
            e.Filter.Add(New FilterCondition(DSRechStat, dvRechStat.TableViewName, flt))
        End If
        If _idVendeur <> -1 Then
            e.Filter.Add(New FilterCondition(DSRechStat, dvRechStat.TableViewName, "idVendeur = " & _idVendeur))
        End If
        ' Client filtering is skipped for the purchase views (RechStatA*, RechStatMagA*); -1 means
        ' no seller or client filter.
        If _idClient <> -1 AndAlso Not dvRechStat.TableViewName.Replace("Mag", "").StartsWith("RechStatA") Then
            e.Filter.Add(New FilterCondition(DSRechStat, dvRechStat.TableViewName, "idClient = " & _idClient))
        End If

    End Sub

    ''' <summary>
    ''' Restricts every zoom fill to the printed model. When all stores are selected, it limits
    ''' stores to this station's magView entries; otherwise it uses the user's filterMag rows.
    ''' Example: PosteId 4 gives "idMag in (select idMag from magView where idPoste=4)".
    ''' </summary>
    Private Sub DSZoomStat_BeforeFill(sender As Object, e As FillEventArgs) Handles DSZoomStat.BeforeFill

        e.Filter.Add(New FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idMod=" & _idModPrint))

        If gMagSelector.AllElemSelected Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idMag in (select idMag from magView where idPoste=" & MyPoste.PosteId & ")"))
        Else
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, _currentZoomDv.TableViewName, "idMag in (select id from filterMag where uid=" & gDBConfigMgr.userId & ")"))
        End If

        ' The seller filter applies to the seller's sales view only, not to stock or purchases.
        If _idVendeur <> -1 AndAlso _currentZoomDv Is dvZoomStatVVendeur Then
            e.Filter.Add(New FilterCondition(DSRechStat, _currentZoomDv.TableViewName, "idVendeur = " & _idVendeur))
        End If

    End Sub

    ' Save/Load dialog options
    Protected Overrides Sub SaveDialogOptions()
        ' Saves the cumulation checkbox and every ColMenu value as the string "True" or "False"
        ' under the enum member's name.
        gDialogOptMgr.SetOption(Me, chkNoCumul)
        For Each item As ColMenu In [Enum].GetValues(GetType(ColMenu))
            gDialogOptMgr.SetOption(Me, item.ToString, _colGroupValues(item).ToString)
        Next

    End Sub

    ''' <summary>
    ''' Loads every ColMenu value and defaults to "False" when none is stored. It then adds the
    ''' column menus: turnover, weeks of stock and discount only for non-purchase statistics.
    ''' Finally it rebuilds the grid with PrepareGrid2.
    ''' </summary>
    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkNoCumul, False)
        For Each item As ColMenu In [Enum].GetValues(GetType(ColMenu))
            _colGroupValues(item) = CBool(gDialogOptMgr.GetOption(Me, item.ToString, "False"))
        Next
        AddColMenu("Stocks", ColMenu.Stocks, _colGroupValues(ColMenu.Stocks))
        AddColMenu("Marge", ColMenu.Marge, _colGroupValues(ColMenu.Marge))
        AddColMenu("Premier A/V", ColMenu.PremierAchatVente, _colGroupValues(ColMenu.PremierAchatVente))
        AddColMenu("Dernier A/V", ColMenu.DernierAchatVenteStock, _colGroupValues(ColMenu.DernierAchatVenteStock))
        If _typeStat <> TypeStatEnum.Achat Then
            AddColMenu("C.A. HT", ColMenu.CA, _colGroupValues(ColMenu.CA))
            AddColMenu("Semaines de stock", ColMenu.SemainesStock, _colGroupValues(ColMenu.SemainesStock))
            AddColMenu("Remise", ColMenu.Remise, _colGroupValues(ColMenu.Remise))
        End If
        AddColMenu("Critères", ColMenu.Critères, _colGroupValues(ColMenu.Critères))
        AddColMenu("Observation", ColMenu.Observation, _colGroupValues(ColMenu.Observation))
        AddColMenu("Référence", ColMenu.Reference, _colGroupValues(ColMenu.Reference))
        PrepareGrid2()
    End Sub
End Class
