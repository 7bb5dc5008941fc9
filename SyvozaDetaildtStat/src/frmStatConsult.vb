' Shows stock, sales and purchase statistics for one model or one article in a modal window,
' filtered by store selection, an optional salesperson and a GC mode. Callers set SetModelData and
' SetDateInfo, and optionally IdVendeur, NomVendeur and GCStatMode, before calling the ShowDialog
' overload. That overload fills DSZoomStat once per needed view and sets modeConsult before each
' fill, because DSZoomStat_BeforeFill reads it to pick the view and its filters. ucCTLStat1 then
' feeds ucDetStatArt1 through its selection events. F4 or the mode button cycles the displayed
' quantity, F5 or the print button prints, and zooming on an article from a model view opens a
' nested copy of this form.
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect
Imports Syvoza.slStVt

Public Class frmStatConsult

#Region "Champs privés"
    Private tr As slTools.CBaseTrace = slTools.CBaseTrace.GetTracePtr()
    ''' <summary>
    ''' Chooses between a whole model (every colour and length) and one article (a fixed colour,
    ''' plus a length when one is given); the data filters, the title and the zoom behaviour all
    ''' depend on it.
    ''' </summary>
    Private Enum StatConsultType
        MODELE
        ARTICLE
    End Enum
    Private idMod As Integer
    ''' <summary>
    ''' Holds -1 when a model is consulted; any value of 0 or more makes SetModelData switch to
    ''' article mode.
    ''' </summary>
    Private idArt As Long
    Private idCoul As Integer
    Private idTail As Integer
    Private idLong As Integer
    ''' <summary>
    ''' True only for an article with a non-zero length; it is passed to RefreshControlModel,
    ''' including when the grouping is changed.
    ''' </summary>
    Private isCTL As Boolean = False
    Private typeConsult As StatConsultType
    Private typeStat As TypeStatEnum
    ''' <summary>
    ''' Tracks which quantity is shown (stock, sales or purchases). DSZoomStat_BeforeFill, SetTitle,
    ''' RefreshData and the print header all read it, so it must be set before each fill.
    ''' </summary>
    Private modeConsult As ModeConsultStatEnum
    Private displayAllMag As Boolean
    Private ucDateASel As ucDateRange
    Private ucDateVSel As ucDateRange
    ''' <summary>
    ''' Holds the prefix built in ShowDialog (stat type, salesperson, model or article). SetTitle
    ''' adds the quantity label for the current mode, and print titles reuse it.
    ''' </summary>
    Private title As String
    Private printTitle As String
    ''' <summary>
    ''' Holds the sales view picked in ShowDialog from the salesperson and GC mode; it stays Nothing
    ''' until then.
    ''' </summary>
    Private currentDVVente As C1.Data.C1DataView
#End Region

''' <summary>
''' -1 means no salesperson. Any other value selects the per-salesperson sales view and adds an
''' idVendeur filter to sales fills.
''' </summary>
Private _idVendeur As Integer = -1
    Public Property IdVendeur() As Integer
        Get
            Return _idVendeur
        End Get
        Set(ByVal value As Integer)
            _idVendeur = value
        End Set
    End Property

    Private _nomVendeur As String = Nothing
    Public Property NomVendeur() As String
        Get
            Return _nomVendeur
        End Get
        Set(ByVal value As String)
            _nomVendeur = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the view that excludes both PVC and GC. Two of the enum values make ShowDialog
    ''' return Abort without showing the form.
    ''' </summary>
    Private _excludeGC As GCFilterMode = GCFilterMode.excludePVC_GC
    Public Property GCStatMode() As GCFilterMode
        Get
            Return _excludeGC
        End Get
        Set(ByVal value As GCFilterMode)
            _excludeGC = value
        End Set
    End Property

    ''' <summary>
    ''' Précise les informations sur le modèle à afficher.
    ''' </summary>
    Public Sub SetModelData(ByVal idMod As Integer, Optional ByVal idArt As Long = -1, Optional ByVal idCoul As Integer = 0, Optional ByVal idTail As Integer = 0, Optional ByVal idLong As Integer = 0)
        ' Example: SetModelData(12) leaves idArt at -1, so model mode is used and the title ends
        ' with the text returned by ucDetStatArt1.SetModelData(12). SetModelData(12, 500, 3, 2, 0)
        ' gives article mode with isCTL False.
        Me.idMod = idMod
        Me.idArt = idArt
        Me.idCoul = idCoul
        Me.idLong = idLong
        Me.idTail = idTail
        If idArt >= 0 Then
            Me.Text = "Statistiques article " & idArt
            typeConsult = StatConsultType.ARTICLE
            ucDetStatArt1.FixeCoulLong(True)
            If idLong <> 0 Then
                ' isCTL is only updated in the article branch; in model mode it keeps its earlier
                ' value, which starts as False.
                isCTL = True
            Else
                isCTL = False
            End If
            ucDetStatArt1.SetModelData(idMod)
        Else
            typeConsult = StatConsultType.MODELE
            ucDetStatArt1.FixeCoulLong(False)
            Me.Text = "Statistiques modèle " & ucDetStatArt1.SetModelData(idMod)
        End If
    End Sub

    ''' <summary>
    ''' The same range objects are passed on to nested zoom windows. Store is called on them just
    ''' before each sales or purchase fill, and the print header reads their start and end dates.
    ''' </summary>
    Public Sub SetDateInfo(ByVal ucDateASel As ucDateRange, ByVal ucDateVSel As ucDateRange)
        Me.ucDateASel = ucDateASel
        Me.ucDateVSel = ucDateVSel
    End Sub

    ''' <summary>
    ''' Affiche la fenêtre et demande à charger
    ''' la bonne vue
    ''' </summary>
    ''' <param name="typeStat">Type de statistique
    ''' (achat, vente, achat/vente, vente/achat)
    ''' </param>
    ''' <param name="displayAllMag">True pour afficher tous les magasins
    ''' du posde. False pour afficher les magasins présents dans 
    ''' la sélection courante des magasins.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function ShowDialog(ByVal typeStat As TypeStatEnum, ByVal displayAllMag As Boolean) As DialogResult
        ' This one-element array is reused for every fill; only its first slot is swapped to the
        ' next view name.
        Dim tabsToFill() As String = {dvZoomStock.TableViewName}
        Me.displayAllMag = displayAllMag
        Me.typeStat = typeStat

        ' With a salesperson set, the GC mode is ignored and the per-salesperson sales view is
        ' always used.
        If IdVendeur = -1 Then
            Select Case GCStatMode
                Case GCFilterMode.excludeGC
                    currentDVVente = dvZoomStatVHorsGC

                Case GCFilterMode.onlyGC
                    currentDVVente = dvZoomStatVGC

                Case GCFilterMode.excludePVC_GC
                    currentDVVente = dvZoomStatV

                Case GCFilterMode.onlyPVC
                    ' The form is never shown in these two modes; the caller only receives Abort.
                    Return Windows.Forms.DialogResult.Abort

                Case GCFilterMode.onlyGC_PVC
                    Return Windows.Forms.DialogResult.Abort

            End Select
        Else
            currentDVVente = dvZoomStatVVendeur
        End If

        ' Le temps d'installer chaque vue
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If Not slBase.defs.MyPoste.DispPrintPrev Then
            If Not Utils.HasPrinterInstalled() Then
                Me.btPrint.Enabled = False
            End If
        End If

        ' modeConsult must be set before each Fill, because the BeforeFill handler uses it to pick
        ' the view and filters. Stock is always filled first, whatever the stat type.
        modeConsult = ModeConsultStatEnum.STOCK
        ' Remplit le dataView avec les données correspondants
        DSZoomStat.Fill(tabsToFill)
        ' Affiche les ventes
        If typeStat <> TypeStatEnum.Achat Then
            modeConsult = ModeConsultStatEnum.VENTE
            tabsToFill(0) = currentDVVente.TableViewName
            ucDateVSel.Store()
            DSZoomStat.Fill(tabsToFill)
        End If
        ' Affiche les achats
        If typeStat <> TypeStatEnum.Vente Then
            modeConsult = ModeConsultStatEnum.ACHAT
            tabsToFill(0) = "ZoomStatA"
            ucDateASel.Store()
            DSZoomStat.Fill(tabsToFill)
        End If

        ' After the fills, modeConsult is reset to the first quantity named by the type. For
        ' example, AchatVente starts on purchases even though sales were filled more recently.
        Select Case typeStat
            Case TypeStatEnum.Achat
                modeConsult = ModeConsultStatEnum.ACHAT
                title = "Statistiques Achat - "
                Me.SetIcon(My.Resources.StatA_16)
            Case TypeStatEnum.AchatVente
                modeConsult = ModeConsultStatEnum.ACHAT
                title = "Statistiques Achat/Vente - "
                Me.SetIcon(My.Resources.StatAV_16)
            Case TypeStatEnum.Vente
                modeConsult = ModeConsultStatEnum.VENTE
                title = "Statistiques Vente - "
                Me.SetIcon(My.Resources.StatV_16)
            Case TypeStatEnum.VenteAchat
                modeConsult = ModeConsultStatEnum.VENTE
                title = "Statistiques Vente/Achat - "
                Me.SetIcon(My.Resources.statVA_16)
        End Select

        If IdVendeur <> -1 Then
            title &= NomVendeur & " - "
        End If

        ' Model mode selects the first cell. Article mode selects the cell for the article's size,
        ' using idTail from SetModelData or from the zoom procedure.
        If typeConsult = StatConsultType.MODELE Then
            ucCTLStat1.SetDVData(dvZoomStock, dvZoomStatA, currentDVVente)
            ucCTLStat1.SetData(typeStat, idMod, True)
            ucCTLStat1.RefreshControlModel(isCTL, False)
            ucCTLStat1.SelectFirstCell()
            title &= "Détail modèle - "
        Else
            ucCTLStat1.SetDVData(dvZoomStock, dvZoomStatA, currentDVVente)
            ucCTLStat1.SetData(typeStat, idMod, False)
            ucCTLStat1.RefreshControlArticle()
            ucCTLStat1.SelectCell(idTail)
            title &= "Détail article - "
        End If
        ' This must run after title and modeConsult are final, because it combines both into the
        ' window text and the F4 button label.
        Me.SetTitle()

        ucDetStatArt1.SetTypeStat(typeStat)
        If displayAllMag Then
            lblMag.Text = "Tous magasins"
        Else    ' Affiche la liste des magasins de la sélection
            ' The tooltip lets the whole selection title be read when the label is too short to
            ' show it.
            lblMag.Text = slCommun.defs.gMagSelector.Title
            tTip.SetToolTip(lblMag, lblMag.Text)
        End If

        btChangeGrouping.Visible = ucCTLStat1.CanChangeGrouping

        Windows.Forms.Cursor.Current = Cursors.Default

        ' The base ShowDialog is called only after every view is filled, so the first paint
        ' already shows data.
        Return MyBase.ShowDialog()
    End Function

    Private Sub frmStatConsult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This repeats the printer check at load time: without print preview and with no printer
        ' installed, printing stays disabled.
        If Not slBase.defs.MyPoste.DispPrintPrev Then
            If Not Utils.HasPrinterInstalled() Then
                Me.btPrint.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The button label names the quantity the next ChangeDisplayMode will switch to. The empty
    ''' cases (sales type in purchase mode, purchase type in sales mode) are combinations the cycle
    ''' never reaches.
    ''' </summary>
    Private Sub SetTitle()
        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT
                Me.Text = title & "Quantités achetées"
                Select Case typeStat
                    Case TypeStatEnum.Vente
                    Case TypeStatEnum.Achat, TypeStatEnum.VenteAchat
                        Me.btChangeDisplayMode.Text = "Affichage des stocks (F4)"
                    Case TypeStatEnum.AchatVente
                        Me.btChangeDisplayMode.Text = "Affichage des ventes (F4)"
                End Select
            Case ModeConsultStatEnum.STOCK
                Me.Text = title & "Quantités en stock"
                Select Case typeStat
                    Case TypeStatEnum.Achat
                        Me.btChangeDisplayMode.Text = "Affichage des achats (F4)"
                    Case TypeStatEnum.Vente
                        Me.btChangeDisplayMode.Text = "Affichage des ventes (F4)"
                    Case TypeStatEnum.AchatVente
                        Me.btChangeDisplayMode.Text = "Affichage des achats (F4)"
                    Case TypeStatEnum.VenteAchat
                        Me.btChangeDisplayMode.Text = "Affichage des ventes (F4)"
                End Select
            Case ModeConsultStatEnum.VENTE
                Me.Text = title & "Quantités vendues"
                Select Case typeStat
                    Case TypeStatEnum.Achat
                    Case TypeStatEnum.Vente
                        Me.btChangeDisplayMode.Text = "Affichage des stocks (F4)"
                    Case TypeStatEnum.VenteAchat
                        Me.btChangeDisplayMode.Text = "Affichage des achats (F4)"
                    Case TypeStatEnum.AchatVente
                        Me.btChangeDisplayMode.Text = "Affichage des stocks (F4)"
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' The cycles are: Achat goes ACHAT, STOCK, ACHAT; Vente goes VENTE, STOCK, VENTE; AchatVente
    ''' goes ACHAT, VENTE, STOCK, ACHAT; VenteAchat goes VENTE, ACHAT, STOCK, VENTE. No data is
    ''' refetched; the control is told the new mode and the title is rebuilt.
    ''' </summary>
    Private Sub ChangeDisplayMode()
        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT
                Select Case typeStat
                    Case TypeStatEnum.Vente
                    Case TypeStatEnum.Achat, TypeStatEnum.VenteAchat
                        modeConsult = ModeConsultStatEnum.STOCK
                    Case TypeStatEnum.AchatVente
                        modeConsult = ModeConsultStatEnum.VENTE
                End Select
            Case ModeConsultStatEnum.VENTE
                Select Case typeStat
                    Case TypeStatEnum.Achat
                    Case TypeStatEnum.Vente
                        modeConsult = ModeConsultStatEnum.STOCK
                    Case TypeStatEnum.VenteAchat
                        modeConsult = ModeConsultStatEnum.ACHAT
                    Case TypeStatEnum.AchatVente
                        modeConsult = ModeConsultStatEnum.STOCK
                End Select
            Case ModeConsultStatEnum.STOCK
                Select Case typeStat
                    Case TypeStatEnum.Achat
                        modeConsult = ModeConsultStatEnum.ACHAT
                    Case TypeStatEnum.Vente
                        modeConsult = ModeConsultStatEnum.VENTE
                    Case TypeStatEnum.AchatVente
                        modeConsult = ModeConsultStatEnum.ACHAT
                    Case TypeStatEnum.VenteAchat
                        modeConsult = ModeConsultStatEnum.VENTE
                End Select
        End Select
        ucCTLStat1.ChangeDisplayMode(modeConsult)
        SetTitle()
    End Sub

    ''' <summary>
    ''' Demande de zoom sur l'article 
    ''' </summary>
    ''' <param name="idArt">Article sur lequel zommer</param>
    ''' <remarks></remarks>
    Private Sub ZoomArt(ByVal idArt As Long) Handles ucCTLStat1.ZoomArticle
        ' Zooming only happens from a model view limited to the current store selection, and only
        ' with a valid article id. The nested window is opened with displayAllMag True and in
        ' article mode, so it cannot zoom again.
        If typeConsult <> StatConsultType.ARTICLE AndAlso Not displayAllMag AndAlso idArt >= 0 Then
            Using proc As New cProcExec("GetModFromArt")
                proc.AddParam("idArt", idArt)
                ' The current ids only seed the output parameters. The nested window gets its
                ' values from the procedure outputs, so this form's own fields are not used to
                ' build it.
                proc.AddParam("idMod", Me.idMod, ParameterDirection.Output)
                proc.AddParam("idCoul", Me.idCoul, ParameterDirection.Output)
                proc.AddParam("idTail", Me.idTail, ParameterDirection.Output)
                proc.AddParam("idLong", Me.idLong, ParameterDirection.Output)
                proc.Exec()
                ' The procedure output is read into a local model id. A value of -1 means the
                ' article has no model and raises an exception.
                Dim artIdMod As Integer = proc.IntParamValue("idMod")
                If artIdMod <> -1 Then
                    Using dlg As New frmStatConsult
                        ' The salesperson, the date ranges and the stat type are carried over, so
                        ' the nested window shows the same period and the same kind of statistics.
                        dlg.IdVendeur = Me.IdVendeur
                        dlg.NomVendeur = Me.NomVendeur
                        dlg.SetModelData(artIdMod, idArt, proc.IntParamValue("idCoul"), proc.IntParamValue("idTail"), proc.IntParamValue("idLong"))
                        dlg.SetDateInfo(Me.ucDateASel, Me.ucDateVSel)
                        dlg.ShowDialog(typeStat, True)
                    End Using
                Else
                    Throw New SyvozaException("Article non trouvé dans la base !")
                End If
            End Using
        End If
    End Sub


    Private Sub UcCTLStock1_SelectionInfo(ByVal sender As Object, ByVal e As SelectionInfoEventArgs) Handles ucCTLStat1.SelectionInfo
        ' For a multiple selection, only colour, size and length are passed and the two last
        ' values are Nothing. A single selection passes its whole row.
        If e.MultipleSel Then
            ucDetStatArt1.RefreshInfo(e.Couleur, e.Taille, e.Longueur, Nothing, Nothing)
        Else
            ucDetStatArt1.RefreshInfo(e.Row)
        End If
    End Sub

    Private Sub UcCTLStock1_SelectionData(ByVal sender As Object, ByVal e As SelectionDataEventArgs) Handles ucCTLStat1.SelectionData
        ' The current mode is passed along so the detail panel knows whether the cell holds stock,
        ' sales or purchase quantities.
        ucDetStatArt1.RefreshData(Me.modeConsult, DirectCast(e.Elem, cGridElemStat))
    End Sub

    Private Sub UcCTLStock1_CleanSelectionData(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucCTLStat1.CleanSelectionData
        ucDetStatArt1.CleanData()
    End Sub

    Private Sub UcCTLStock1_CleanSelectionInfo(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucCTLStat1.CleanSelectionInfo
        ucDetStatArt1.CleanInfo()
    End Sub

    Private Sub btPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ProcessPrint((Control.ModifierKeys And Keys.Shift) = Keys.Shift)   ' Force preview si la touche shift est pressée
    End Sub

    ''' <summary>
    ''' F4 cycles the display mode like the button. F5 prints only when printing is enabled, and
    ''' Shift with F5 forces a preview, like Shift with a click on the print button.
    ''' </summary>
    Private Sub frmStockConsult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F4
                ChangeDisplayMode()
                e.Handled = True
            Case Keys.F5
                If Me.btPrint.Enabled Then
                    ProcessPrint(e.Shift)
                End If
                e.Handled = True
        End Select
    End Sub

    Private Sub btChangeDisplayMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btChangeDisplayMode.Click
        ChangeDisplayMode()
    End Sub

    ''' <summary>
    ''' In tree mode, an options dialog fills oStatInfo first, and Cancel ends the method without
    ''' printing. Otherwise the defaults of a new PrintStatOpt are used.
    ''' </summary>
    Private Sub ProcessPrint(ByVal forcePreview As Boolean)
        tr.TraceFunctionEntry(False)
        Dim oStatInfo As New PrintStatOpt()

        If ucCTLStat1.isTree Then
            Using dlg As New frmPrintStatDetOpt()
                If dlg.ShowDialog(typeStat, typeConsult = StatConsultType.MODELE, oStatInfo) = DialogResult.Cancel Then
                    oStatInfo = Nothing
                    Exit Sub
                End If
            End Using
        End If

        ' Initialisation de la doc
        Dim localCPrintOpt As New CPrintOpt
        localCPrintOpt.docTitle = "Impression des statistiques"
        localCPrintOpt.orientation = oStatInfo.printOrientation
        localCPrintOpt.singleCTL = True

        If Not oStatInfo.compare Then
            ' Impression de la grille
            localCPrintOpt.expandCTL = oStatInfo.expandMag
            ' printTitle must be set before PrintControl, because the PrintingCTLHeader handler
            ' writes it at the top of each printed grid.
            printTitle = Me.Text
            ucCTLStat1.StartPrintDoc(localCPrintOpt)
            ucCTLStat1.PrintControl(forcePreview)
            ucCTLStat1.EndPrintMode()
        Else
            ' Affichage pour comparer
            Select Case typeStat
                Case TypeStatEnum.Achat
                    printTitle = title & "Comparaisons achats / stocks"
                Case TypeStatEnum.Vente
                    printTitle = title & "Comparaisons ventes / stocks"
                Case TypeStatEnum.AchatVente
                    printTitle = title & "Comparaisons achats / ventes / stocks"
                Case TypeStatEnum.VenteAchat
                    printTitle = title & "Comparaisons ventes / achats / stocks"
            End Select
            ' In compare mode the grid is not expanded here; expandMag goes to SetCompareMode
            ' instead. The calls close in reverse order: EndCompareMode first, then EndPrintMode.
            localCPrintOpt.expandCTL = False
            ucCTLStat1.StartPrintDoc(localCPrintOpt)
            ucCTLStat1.SetCompareMode(oStatInfo.expandMag)
            ucCTLStat1.PrintControl(forcePreview)
            ucCTLStat1.EndCompareMode()
            ucCTLStat1.EndPrintMode()
        End If
        oStatInfo = Nothing
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Builds the printed header: the title, then the store label for models only, then, outside
    ''' stock mode, a table whose row 0 holds the date range of the active mode and row 1 the
    ''' salesperson when one is named, then the model header from the control.
    ''' </summary>
    Private Sub UcCTLStat1_PrintingCTLHeader(ByVal sender As Object, ByVal e As PrintCTLHeaderEventArgs) Handles ucCTLStat1.PrintingCTLHeader
        tr.TraceFunctionEntry(False)
        Try
            e.GridPrinter.AddText(Me.printTitle, CGridPrinter.PrintStyleEnum.HeaderCenterTitle)
            Dim header As C1.C1Preview.RenderTable
            ' Pour le comparatif un seul article sera imprimé. Il n'y aura qu'une seule entête à ajouter
            If typeConsult = StatConsultType.MODELE Then
                ' Affichage des magasins
                e.GridPrinter.AddText(Me.lblMag.Text, CGridPrinter.PrintStyleEnum.Line)
            End If
            ' Stock quantities have no period, so no date table is added in stock mode.
            If modeConsult <> ModeConsultStatEnum.STOCK Then
                ' Affichage de la plage de date
                header = e.GridPrinter.PrepareHeaderTable()
                If modeConsult = ModeConsultStatEnum.ACHAT Then
                    header.Cells(0, 0).Text = "Plage de date: " & ucDateASel.StartDateStr() & " au " & ucDateASel.EndDateStr()
                Else
                    header.Cells(0, 0).Text = "Plage de date: " & ucDateVSel.StartDateStr() & " au " & ucDateVSel.EndDateStr()
                End If
                ' Ajout du vendeur
                If (Not Me.NomVendeur Is Nothing) Then
                    header.Cells(1, 0).Text = "Vendeur: " & Me.NomVendeur
                End If
                e.GridPrinter.AddElement(header)
                e.GridPrinter.NewLine()
            End If
            ucCTLStat1.PrintModeleHeader(idMod)
        Catch ex As Exception
            ' Any header failure is rethrown wrapped as a SyvozaException, with the original
            ' exception kept as inner.
            Throw New SyvozaException("Erreur d'impression:", ex)
        End Try
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Runs before every DSZoomStat.Fill, with the view chosen from modeConsult. Filters are always
    ''' added for store scope and model; the salesperson filter applies only to sales. Example:
    ''' article mode with idMod 12, idCoul 3 and idLong 0 adds the store filter, "idMod=12" and
    ''' "idCoul=3", but no length filter.
    ''' </summary>
    Private Sub DSZoomStat_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSZoomStat.BeforeFill
        Dim viewName As String = Nothing

        Select Case modeConsult
            Case ModeConsultStatEnum.ACHAT
                viewName = dvZoomStatA.TableViewName
            Case ModeConsultStatEnum.STOCK
                viewName = dvZoomStock.TableViewName
            Case ModeConsultStatEnum.VENTE
                viewName = currentDVVente.TableViewName

                If Me.IdVendeur <> -1 Then
                    'Filtre la table des ventes pour ne prendre en compte que les ventes du vendeur sélectionnné
                    e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, viewName, "idVendeur = " & Me.IdVendeur))
                End If
        End Select

        ' With displayAllMag, every store attached to this workstation is included. Otherwise only
        ' the stores in the current user's filterMag selection are included.
        If Me.displayAllMag Then
            ' Ajoute un filtre pour ne prendre que les magasins du poste
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, viewName, "idMag in (select idMag from magView where idPoste=" & slBase.defs.MyPoste.PosteId & ")"))
        Else
            ' Ajoute un filtre pour ne prendre que les maggasins de la sélection
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, viewName, "idMag in (select id from filterMag where uid=" & slConnect.defs.gDBConfigMgr.userId & ")"))
        End If

        ' Ajoute un filtre général pour le modèle
        e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, viewName, "idMod=" & idMod))
        ' Ajoute, si nécessaire un filtre sur la couleur et la taille
        If typeConsult = StatConsultType.ARTICLE Then
            ' Filtre sur la couleur
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, viewName, "idCoul=" & idCoul))
            ' Filtre sur la longueur
            If idLong <> 0 Then
                e.Filter.Add(New C1.Data.FilterCondition(DSZoomStat, viewName, "idLong = " & idLong))
            End If
        End If

    End Sub

    Private Sub btChangeGrouping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeGrouping.Click
        ' This Static local keeps its value between clicks on the same form. The first click sets
        ' it to True and groups by store, and the button label then offers the other grouping.
        Static groupByMag As Boolean = False
        groupByMag = Not groupByMag
        Me.ucCTLStat1.RefreshControlModel(Me.isCTL, groupByMag)

        If groupByMag Then
            Me.btChangeGrouping.Text = "Grouper par couleur"
        Else
            Me.btChangeGrouping.Text = "Grouper par magasin"
        End If
    End Sub

End Class
