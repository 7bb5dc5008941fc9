Imports Syvoza.slBase
Imports Syvoza.slStVt
Imports Syvoza.slCommun
Imports Syvoza.Detail

''' <summary>
''' Loads one model's stock, purchases and sales for the selected stores into three views on one
''' dataset, hands them to ucCTLStat1, and lets the user cycle between the three quantities on
''' screen and in print.
''' </summary>
Public Class frmRepartCTL
#Region "Declarations"

    Public Sub New()
        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not MyBase.DesignMode Then
            ' The designer filter is detached and replaced by the variant this workstation asks
            ' for; assigning the WithEvents field moves the FilterChanged handler to the new
            ' control.
            Me.szFilter.Controls.Remove(UcProdFilter1)
            If defs.MyPoste.LoadSimpleProductFilter Then
                ' Each filter variant is built from the designer instance it replaces.
                UcProdFilter1 = New ucProdFilterQuick(Me.UcProdFilter1)
            Else
                UcProdFilter1 = New ucProdFilter(Me.UcProdFilter1)
            End If
            ' The new filter goes back into the same container the designer one was removed from.
            Me.szFilter.Controls.Add(UcProdFilter1)
        End If
        Me.RequiredAccess = UserAccess.Invent
    End Sub

#End Region
#Region "Affichage"
    ''' <summary>
    ''' The store selector is swapped in the same way as the product filter in the constructor, and
    ''' the result of the base dialog is returned unchanged.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal typeDeBon As TypeBon) As System.Windows.Forms.DialogResult
        Me.szFilter.Controls.Remove(Me.ucElemSel)
        ' The store selector is rebuilt on each call, so its selection mode is initialized again
        ' before showing.
        Me.ucElemSel = New ucMagSel(Me.ucElemSel)
        Me.szFilter.Controls.Add(Me.ucElemSel)
        Me.ucElemSel.InitSelectionMode()
        Return MyBase.ShowDialog()
    End Function

    Private Sub CodeSQL()
    End Sub

#End Region
#Region "Loads et FilterChanged"

    Private Sub frmRepartCTL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Printing stays available if either print preview or a printer exists; only when both are
        ' missing is it disabled.
        If (Not defs.MyPoste.DispPrintPrev) AndAlso (Not Utils.HasPrinterInstalled()) Then
            Me.btPrint.Enabled = False
        End If
    End Sub

#End Region
#Region "Events Controles"

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
    End Sub

#End Region
#Region "Recherche et affichage"

    ' Stock, achats et ventes du modèle recherché, lus comme dans frmStatConsult.
    Private WithEvents DSRepart As New C1.Data.C1DataSet With {.Name = "DSRepart", .DataLibrary = "slDataLibrary", .SchemaClassName = "Syvoza.slDataLibrary.DataClass"}
    ''' <summary>
    ''' All three views share DSRepart, so a single Clear empties them together. Stock rows are
    ''' sorted per article and store, while the stat views are sorted per store, colour, size and
    ''' length.
    ''' </summary>
    Private ReadOnly dvStock As New C1.Data.C1DataView With {.DataSet = DSRepart, .TableViewName = "ZoomStock", .Sort = "idMod,idArt,idMag"}
    Private ReadOnly dvStatA As New C1.Data.C1DataView With {.DataSet = DSRepart, .TableViewName = "ZoomStatA", .Sort = "idMod, idMag, idCoul, idTail, idLong"}
    Private ReadOnly dvStatV As New C1.Data.C1DataView With {.DataSet = DSRepart, .TableViewName = "ZoomStatV", .Sort = "idMod, idMag, idCoul, idTail, idLong"}
    ''' <summary>
    ''' This fixed type is passed to UcDetStatArt1, ucCTLStat1, the print options dialog and
    ''' frmStatConsult.
    ''' </summary>
    Private ReadOnly typeStat As defs.TypeStatEnum = defs.TypeStatEnum.AchatVente
    ''' <summary>
    ''' While this is -1 no search has run, and ChangeDisplayMode and ProcessPrint return without
    ''' doing anything.
    ''' </summary>
    Private idMod As Integer = -1
    Private nomMod As String
    Private isCTL As Boolean
    ''' <summary>
    ''' Read by BeforeFill to choose the filtered view, by SetTitle, by the print header and when
    ''' the detail panel is refreshed.
    ''' </summary>
    Private modeConsult As ModeConsultStatEnum

    ''' <summary>
    ''' Le modèle du filtre : son stock, ses achats sur la période d'achat et ses ventes sur la
    ''' période de vente, dans les magasins sélectionnés, répartis par couleur, taille et longueur.
    ''' </summary>
    Private Sub btSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.Click
        Dim id As Integer = CInt(UcProdFilter1.idMod)
        If id = -1 Then
            slTools.SyvozaMessage.Show("Choisissez un modèle", Text)
            Return
        End If
        Cursor.Current = Cursors.WaitCursor
        ' This must be set before the fills, because BeforeFill builds its idMod filter from this
        ' field.
        idMod = id
        DSRepart.Clear()
        ' BeforeFill filtre la vue de modeConsult : il est fixé avant chaque Fill.
        modeConsult = ModeConsultStatEnum.STOCK
        DSRepart.Fill(New String() {dvStock.TableViewName})
        modeConsult = ModeConsultStatEnum.VENTE
        ' Each date selector stores its period just before the fill that uses it, while the stock
        ' fill runs with no date step.
        ucDateVSel.Store()
        DSRepart.Fill(New String() {dvStatV.TableViewName})
        modeConsult = ModeConsultStatEnum.ACHAT
        ucDateASel.Store()
        ' Purchases are filled last, so modeConsult is left at ACHAT and the first title shows
        ' purchased quantities.
        DSRepart.Fill(New String() {dvStatA.TableViewName})

        UcDetStatArt1.FixeCoulLong(False)
        nomMod = UcDetStatArt1.SetModelData(idMod)
        UcDetStatArt1.SetTypeStat(typeStat)
        ' The three views are handed over before SetData, the refresh and the first cell
        ' selection.
        ucCTLStat1.SetDVData(dvStock, dvStatA, dvStatV)
        ucCTLStat1.SetData(typeStat, idMod, True)
        ucCTLStat1.RefreshControlModel(isCTL, False)
        ucCTLStat1.SelectFirstCell()
        ' Only purchases and sales are counted, so a model that has stock but no movements still
        ' shows the label. For example, 0 purchases, 0 sales and 5 stock rows give True.
        lblNoResult.Visible = (dvStatA.Count + dvStatV.Count = 0)
        SetTitle()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub DSRepart_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSRepart.BeforeFill
        Dim viewName As String
        ' Case Else covers STOCK, which is the mode set before the stock fill.
        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT
                viewName = dvStatA.TableViewName
            Case ModeConsultStatEnum.VENTE
                viewName = dvStatV.TableViewName
            Case Else
                viewName = dvStock.TableViewName
        End Select
        ' For example, with idMod 42 the condition reads "idMod=42".
        e.Filter.Add(New C1.Data.FilterCondition(DSRepart, viewName, "idMod=" & idMod))
        ' Les magasins de la sélection (ucElemSel), enregistrée pour l'utilisateur dans filterMag.
        e.Filter.Add(New C1.Data.FilterCondition(DSRepart, viewName, "idMag in (select id from filterMag where uid=" & slConnect.defs.gDBConfigMgr.userId & ")"))
    End Sub

    ''' <summary>
    ''' Achats, puis ventes, puis stock ; le bouton annonce l'affichage suivant.
    ''' </summary>
    Private Sub SetTitle()
        ' Each mode's button text names the mode that ChangeDisplayMode switches to next, so the
        ' two Select blocks must stay in step.
        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT
                Text = "Répartition " & nomMod & " - Quantités achetées"
                btChangeDisplayMode.Text = "Affichage des ventes (F4)"
            Case ModeConsultStatEnum.VENTE
                Text = "Répartition " & nomMod & " - Quantités vendues"
                btChangeDisplayMode.Text = "Affichage des stocks (F4)"
            Case ModeConsultStatEnum.STOCK
                Text = "Répartition " & nomMod & " - Quantités en stock"
                btChangeDisplayMode.Text = "Affichage des achats (F4)"
        End Select
    End Sub

    Private Sub ChangeDisplayMode()
        If idMod = -1 Then Return
        ' The cycle runs ACHAT to VENTE to STOCK and back to ACHAT, and any other value restarts
        ' at ACHAT.
        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT
                modeConsult = ModeConsultStatEnum.VENTE
            Case ModeConsultStatEnum.VENTE
                modeConsult = ModeConsultStatEnum.STOCK
            Case Else
                modeConsult = ModeConsultStatEnum.ACHAT
        End Select
        ucCTLStat1.ChangeDisplayMode(modeConsult)
        SetTitle()
    End Sub

    Private Sub btChangeDisplayMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btChangeDisplayMode.Click
        ChangeDisplayMode()
    End Sub

    Private Sub btPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ' Shift force l'aperçu.
        ProcessPrint((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    Private Sub frmRepartCTL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F4
                ChangeDisplayMode()
                e.Handled = True
            Case Keys.F5
                ' F5 follows the same Enabled rule as the print button. Both keys are marked
                ' handled even when nothing happens.
                If btPrint.Enabled Then ProcessPrint(e.Shift)
                e.Handled = True
        End Select
    End Sub

    Private Sub ProcessPrint(ByVal forcePreview As Boolean)
        If idMod = -1 Then Return
        Dim opt As New PrintStatOpt()
        ' The options dialog appears only for the tree display. Otherwise the default PrintStatOpt
        ' is used, and cancelling the dialog prints nothing.
        If ucCTLStat1.isTree Then
            Using dlg As New frmPrintStatDetOpt()
                If dlg.ShowDialog(typeStat, True, opt) = DialogResult.Cancel Then Return
            End Using
        End If
        ucCTLStat1.StartPrintDoc(New CPrintOpt With {.docTitle = "Impression de la répartition", .orientation = opt.printOrientation,
                                                     .singleCTL = True, .expandCTL = opt.expandMag AndAlso Not opt.compare})
        ' Compare mode only wraps PrintControl, and it ends before EndPrintMode.
        If opt.compare Then ucCTLStat1.SetCompareMode(opt.expandMag)
        ucCTLStat1.PrintControl(forcePreview)
        If opt.compare Then ucCTLStat1.EndCompareMode()
        ucCTLStat1.EndPrintMode()
    End Sub

    Private Sub ucCTLStat1_PrintingCTLHeader(ByVal sender As Object, ByVal e As PrintCTLHeaderEventArgs) Handles ucCTLStat1.PrintingCTLHeader
        e.GridPrinter.AddText(Text, CGridPrinter.PrintStyleEnum.HeaderCenterTitle)
        e.GridPrinter.AddText(defs.gMagSelector.Title, CGridPrinter.PrintStyleEnum.Line)
        ' The stock display has no period, so only purchases and sales print a date range.
        If modeConsult <> ModeConsultStatEnum.STOCK Then
            Dim header As C1.C1Preview.RenderTable = e.GridPrinter.PrepareHeaderTable()
            ' The date selector matches the mode on screen: the purchase period for ACHAT,
            ' otherwise the sales period.
            Dim dr As ucDateRange = If(modeConsult = ModeConsultStatEnum.ACHAT, ucDateASel, ucDateVSel)
            header.Cells(0, 0).Text = "Plage de date: " & dr.StartDateStr() & " au " & dr.EndDateStr()
            e.GridPrinter.AddElement(header)
            e.GridPrinter.NewLine()
        End If
        ucCTLStat1.PrintModeleHeader(idMod)
    End Sub

    Private Sub ucCTLStat1_SelectionInfo(ByVal sender As Object, ByVal e As SelectionInfoEventArgs) Handles ucCTLStat1.SelectionInfo
        ' A multiple selection sends colour, size and length with the last two arguments empty,
        ' while a single selection sends its row.
        If e.MultipleSel Then
            UcDetStatArt1.RefreshInfo(e.Couleur, e.Taille, e.Longueur, Nothing, Nothing)
        Else
            UcDetStatArt1.RefreshInfo(e.Row)
        End If
    End Sub

    Private Sub ucCTLStat1_SelectionData(ByVal sender As Object, ByVal e As SelectionDataEventArgs) Handles ucCTLStat1.SelectionData
        UcDetStatArt1.RefreshData(modeConsult, DirectCast(e.Elem, cGridElemStat))
    End Sub

    Private Sub ucCTLStat1_CleanSelectionData(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucCTLStat1.CleanSelectionData
        UcDetStatArt1.CleanData()
    End Sub

    ''' <summary>
    ''' Double-clic sur un article : ses statistiques dans frmStatConsult (son modèle, sa couleur,
    ''' sa taille et sa longueur), sur les périodes d'achat et de vente de l'écran.
    ''' </summary>
    Private Sub ucCTLStat1_ZoomArticle(ByVal idArt As Long) Handles ucCTLStat1.ZoomArticle
        ' Negative article ids are ignored.
        If idArt < 0 Then Return
        Using proc As New slConnect.cProcExec("GetModFromArt")
            proc.AddParam("idArt", idArt)
            For Each nom As String In New String() {"idMod", "idCoul", "idTail", "idLong"}
                ' The four output parameters start at 0. An idMod of -1 returned by the procedure
                ' means the article was not found.
                proc.AddParam(nom, 0, ParameterDirection.Output)
            Next
            proc.Exec()
            If proc.IntParamValue("idMod") = -1 Then Throw New slTools.cTools.SyvozaException("Article non trouvé dans la base !")
            Using dlg As New frmStatConsult
                dlg.SetModelData(proc.IntParamValue("idMod"), idArt, proc.IntParamValue("idCoul"), proc.IntParamValue("idTail"), proc.IntParamValue("idLong"))
                ' The consultation reuses this screen's two date selectors, so it shows the same
                ' periods.
                dlg.SetDateInfo(ucDateASel, ucDateVSel)
                dlg.ShowDialog(typeStat, True)
            End Using
        End Using
    End Sub

    Private Sub ucCTLStat1_CleanSelectionInfo(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucCTLStat1.CleanSelectionInfo
        UcDetStatArt1.CleanInfo()
    End Sub

#End Region

End Class
