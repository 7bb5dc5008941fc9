' Lists fiscal closing periods (days, months or the previous fiscal year) for the selected stores
' in a tree grid, lets the user tick which ones to close, and sends the ticked periods to
' ClotureMgr. OptionsChanged turns the radio buttons into a mode and a date range. FillGrid
' queries ClotureMgr with that range and fills one row per store and period. ChangeGroupingOrder
' then groups the rows by store or by date and derives each group's flags from its rows.
' ValidateEdit keeps the ticks consistent so that closing runs in date order, and StartCloture
' confirms, closes each ticked data row and searches again.
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slStock

Public Class frmClotureFiscale
    Private Enum clotureMode
        jour
        mois
        annee
    End Enum


    ''' <summary>
    ''' Sets up an editable, groupable tree grid with no column sorting and no total row, restricted
    ''' to administrator access.
    ''' </summary>
    Sub New()
        InitializeComponent()
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = myColList
        Me.fgAllowEdit = True
        Me.fgAllowGrouping = True
        Me.fgAllowSorting = AllowSortingEnum.None
        Me.hasTotalRow = False
        Me.isTreeMode = True
        Me.RequiredAccess = UserAccess.acADMIN
        SetIcon(My.Resources.ClotureFiscale_16)
        ClearGridTTip()
    End Sub

    ''' <summary>
    ''' Définition des informations instellables pour chaque colonne du recherchQuery
    ''' </summary>
    ''' <remarks></remarks>
    Private myColList As New List(Of cGridColDesc)(New cGridColDesc() _
        {
            New cGridColDesc("sel", cGridColDesc.gridColType.checkBox, 4), 'sel
            New cGridColDesc("Magasin", cGridColDesc.gridColType.ngString), 'nomMag
            New cGridColDesc("Date", cGridColDesc.gridColType.ngString), 'strPeriode
            New cGridColDesc("Clôturable", cGridColDesc.gridColType.ngBoolean), 'IsCloturable
            New cGridColDesc("Clôturé", cGridColDesc.gridColType.ngBoolean), 'IsCloture
            New cGridColDesc("idMag", cGridColDesc.gridColType.ngInteger, 1), 'idMag
            New cGridColDesc("Date debut", cGridColDesc.gridColType.ngDate, 1) 'dateDebut
        })


    ''' <summary>
    ''' Column positions in the myColList order; lastCol is one past the last real column.
    ''' </summary>
    Private Enum colDef
        sel
        nomMag
        strPeriode
        isCloturable
        isCloture
        idMag
        dateDebut
        lastCol
    End Enum


    ''' <summary>
    ''' Holds the initial value only until OptionsChanged reads the radio buttons during
    ''' InitializeDialog.
    ''' </summary>
    Private _clotureMode As clotureMode = clotureMode.mois


    ''' <summary>
    ''' OptionsChanged runs before the grouping combo is set, so the mode and period exist before
    ''' any search or regrouping.
    ''' </summary>
    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        OptionsChanged()
        cbGroupement.SelectedIndex = 0
        btPrint.Visible = False
    End Sub

    ''' <summary>
    ''' Blocage des boutons d'action dans le cas le la conposition à vide
    ''' </summary>
    ''' <param name="enable"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' A period starting before ModuleClotureStartDate stays unclosable after a search too.
        btCloture.Enabled = enable AndAlso (cTools.IsDevSyvozaMachine OrElse _startPeriode >= ClotureMgr.ModuleClotureStartDate)
    End Sub

    ''' <summary>
    ''' Both bounds are set only by OptionsChanged and are used by the day and month queries and by
    ''' the closing-button rule.
    ''' </summary>
    Private _startPeriode As Date
    Private _endPeriode As Date

    Protected Overrides Function PreProcessSearch() As Boolean
        'Selon le mode, vérifie si l'on autorise la recherche :
        'Impossible de clôturer un exercice courant en cours d'exercice
        If (_clotureMode = clotureMode.annee) AndAlso (rbActuel.Checked) Then
            SyvozaMessage.Show("Vous ne pouvez pas clôturer l'exercice courant en cours d'exercice",
                               "Clôture fiscale")
            Return False
        End If
        Return True
    End Function


    Protected Overrides Function FillGrid() As Integer
        Dim myResult As List(Of cClotureInfo) = Nothing

        ' A Date > Magasin grouping may have moved Date ahead of Magasin; moving it back restores
        ' the myColList positions before rows are written by colDef index.
        If fgResult.Cols("Magasin").Index > fgResult.Cols("Date").Index Then
            fgResult.Cols("Magasin").Move(fgResult.Cols("Date").Index)
        End If
        ClearGridTTip()


        BeginDatabaseSearch()
        Select Case _clotureMode
            Case clotureMode.jour
                ' The last argument asks ClotureMgr to leave out periods already closed when the
                ' hide option is ticked.
                myResult = ClotureMgr.GetInfoClotureJour(gMagSelector.SelectedElemListOfInt, _startPeriode, _endPeriode, chkHideClosed.Checked)
            Case clotureMode.mois
                myResult = ClotureMgr.GetInfoClotureMois(gMagSelector.SelectedElemListOfInt, _startPeriode, _endPeriode, chkHideClosed.Checked)
            Case clotureMode.annee
                ' The yearly query takes only the stores and uses no date range, because it always
                ' covers the previous fiscal year.
                myResult = ClotureMgr.GetInfoClotureExercicePrecedent(gMagSelector.SelectedElemListOfInt)
        End Select
        EndDatabaseSearch()


        Dim myCount As Integer = 0

        For Each Result In myResult
            myCount += 1
            ' Progress is the share of rows added so far; for example, the 3rd of 12 results gives
            ' 0.25.
            StepProgressBar(myCount / myResult.Count)


            With fgResult.Rows.Add
                ' Every row starts unticked, and the flags come straight from ClotureMgr.
                .Item(colDef.sel) = False
                .Item(colDef.idMag) = Result.idMag
                .Item(colDef.nomMag) = gMagSelector.ElemName(Result.idMag)
                .Item(colDef.dateDebut) = Result.aDate
                .Item(colDef.isCloturable) = Result.isCloturable
                .Item(colDef.isCloture) = Result.isCloture
                Select Case _clotureMode
                    Case clotureMode.jour
                        ' Day and month labels are display text only; grouping by date sorts on
                        ' the dateDebut column instead.
                        .Item(colDef.strPeriode) = Result.aDate.ToShortDateString
                    Case clotureMode.mois
                        ' "MMM yyyy" uses the current culture's month abbreviation.
                        .Item(colDef.strPeriode) = Result.aDate.ToString("MMM yyyy")
                    Case clotureMode.annee
                        ' Yearly rows all show the exercise range that OptionsChanged wrote into
                        ' the label.
                        .Item(colDef.strPeriode) = lblExerciceInfo.Text
                End Select
            End With
        Next

        Return myResult.Count
    End Function

    Protected Overrides Function PostProcessSearch() As Boolean
        ChangeGroupingOrder()
        Return True
    End Function

    Private Sub ChangeGroupingOrder()
        With fgResult

            ' Updates are suspended so that removing node rows, sorting and rebuilding the tree
            ' redraw once.
            .BeginUpdate()

            'Enlève les lignes de totaux
            ClearTotalRows()

            'Initialise les cases 
            If dataRows Then
                ' All ticks are cleared, because a selection that was consistent under one
                ' grouping is not checked again under the other.
                For rr As Integer = firstDataRow To lastDataRow
                    .Item(rr, colDef.sel) = False
                Next
            End If

            If cbGroupement.SelectedIndex = 0 Then
                'Magasin > Date
                If (.Cols("Magasin").Index > .Cols("Date").Index) Then
                    ' The chosen grouping column must sit at index 1, which Subtotal groups on
                    ' below; swapping Magasin and Date leaves every other colDef position
                    ' unchanged.
                    .Cols("Magasin").Move(.Cols("Date").Index)
                End If
                .Sort(SortFlags.Ascending, .Cols("Magasin").Index)
            Else
                'Date > Magasin
                If (.Cols("Date").Index > .Cols("Magasin").Index) Then
                    .Cols("Date").Move(.Cols("Magasin").Index)
                End If
                ' Rows are sorted on the real start date, not on the formatted text, so months
                ' sort in time order and not alphabetically.
                .Sort(SortFlags.Ascending, .Cols("Date debut").Index)
            End If
            ' Inserts level-0 node rows grouped on column 1, with no aggregate values.
            .Subtotal(AggregateEnum.None, 0, 1, 1)
            isTreeMode = True

            'MAJ des cases à cocher pour les lignes de premier niveau
            For Each mr As Node In fgResult.Nodes
                ' Both flags start True, so a group is marked closable or closed only if every row
                ' below it is; a group with no rows keeps True.
                Dim myCloturee As Boolean = True
                Dim myCloturable As Boolean = True
                ' The node's own row is TopRow, so the scan begins one row below it.
                For row = mr.GetCellRange.TopRow + 1 To mr.GetCellRange.BottomRow
                    If Not RowIsCloturable(row) Then
                        myCloturable = False
                        Exit For
                    End If
                Next
                mr.Row.Item(colDef.isCloturable) = myCloturable

                For row = mr.GetCellRange.TopRow + 1 To mr.GetCellRange.BottomRow
                    If Not RowIsCloturee(row) Then
                        myCloturee = False
                        Exit For
                    End If
                Next
                mr.Row.Item(colDef.isCloture) = myCloturee
            Next
            fgResult.AutoSizeCols()
            .Tree.Show(0)
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Returns False, with a message on pbCheckInfo, when the new tick would break date order.
    ''' Otherwise it cascades the tick to related rows so that the checked set runs without gaps.
    ''' </summary>
    Protected Overrides Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As CheckEnum) As Boolean
        'Vérifie la cohérence du nouveau changement
        Dim myMagId As Integer
        Dim myRow As Integer

        ClearGridTTip()

        ' Ticking requires every earlier period of the same store to be closable, and it also
        ' ticks the earlier unclosed periods.
        If cbState = CheckEnum.Checked Then 'on coche la clôture
            If cbGroupement.SelectedIndex = 0 Then
                'Magasin > date
                If fgResult.Rows(r).IsNode Then
                    If Not RowIsCloturable(r) Then
                        SetGridTTip("Magasin non clôturable")
                        Return False
                    End If

                    If RowIsCloturee(r) Then
                        SetGridTTip("Magasin déjà clôturé")
                        Return False
                    Else
                        ' Ticking a store node ticks its unclosed rows through
                        ' ChangeNodeItemsState.
                        ChangeNodeItemsState(r, cbState)
                    End If
                Else
                    'Vérifie que l'on clôture pas l'avant dernière date avant la dernire date non clôturée
                    If Not RowIsCloturable(r) Then
                        SetGridTTip("Date non clôturable")
                        Return False
                    End If

                    If RowIsCloturee(r) Then
                        SetGridTTip("Date déjà clôturée")
                        Return False
                    End If

                    Dim vr As Integer = r - 1
                    ' Walks up through the same store's rows and stops at its node row, which sits
                    ' above them.
                    While Not fgResult.Rows.Item(vr).IsNode
                        If Not RowIsCloturable(vr) Then
                            SetGridTTip("Une des dates précédentes de ce magasin n'est pas clôturable")
                            Return False
                        End If
                        vr -= 1
                    End While

                    vr = r - 1
                    ' Ticks earlier dates going backward until an already closed one. For example,
                    ' with January closed and February and March open, ticking March also ticks
                    ' February and stops at January.
                    While Not (fgResult.Rows.Item(vr).IsNode)
                        'Selon la fonction de clôture appelée, il n'est pas possible de clôturer des dates d'un magasin
                        'si la clôture antérieur n'est pas clôturée.
                        If RowIsCloturee(vr) Then
                            Exit While
                        End If
                        fgResult.SetCellCheck(vr, 0, cbState)
                        vr -= 1
                    End While
                End If
            Else
                'Date > Magasin
                If fgResult.Rows(r).IsNode Then
                    If RowIsCloturee(r) Then
                        SetGridTTip("Date déjà clôturée")
                        Return False
                    End If
                    If Not RowIsCloturable(r) Then
                        SetGridTTip("Date non clôturable")
                        Return False
                    End If
                    'Vérifie que l'on peut clotuter jusqu'à cette date
                    For vr = firstDataRow To r - 1
                        If fgResult.Rows(vr).IsNode Then
                            If Not RowIsCloturable(vr) Then
                                SetGridTTip("Une des dates précédentes est non clôturable")
                                Return False
                            End If
                        End If
                    Next
                    'Coche toutes les dates jusqu'à la première date clôturée
                    For vr = r To firstDataRow Step -1
                        If fgResult.Rows(vr).IsNode Then
                            If (RowIsCloturee(vr)) Then
                                Exit For
                            End If
                            ChangeNodeItemsState(vr, cbState)
                        End If
                    Next
                Else
                    ' Under a date grouping, one store's rows are spread across several date
                    ' nodes, so they are matched by idMag.
                    myMagId = CInt(fgResult.Item(r, colDef.idMag))
                    If Not RowIsCloturable(r) Then
                        SetGridTTip("Date non clôturable")
                        Return False
                    End If
                    If RowIsCloturee(r) Then
                        SetGridTTip("Date déjà clôturée")
                        Return False
                    End If
                    'Vérifie que l'on peut clôturer tant que l'on clôture jusqu'à cette date
                    For vr = firstDataRow To r - 1
                        ' Only rows of the same store are checked; node rows hold no idMag value
                        ' and are skipped first.
                        If Not fgResult.Rows(vr).IsNode AndAlso (CInt(fgResult.Item(vr, colDef.idMag)) = myMagId) AndAlso Not RowIsCloturable(vr) Then
                            SetGridTTip("Une des dates précédentes de ce magasin est non clôturable")
                            Return False
                        End If
                    Next
                    ' Ticks the same store's earlier unclosed dates going backward, stopping at
                    ' its latest closed one.
                    For vr = r - 1 To firstDataRow Step -1
                        If Not fgResult.Rows(vr).IsNode AndAlso CInt(fgResult.Item(vr, colDef.idMag)) = myMagId Then
                            If RowIsCloturee(vr) Then
                                Exit For
                            End If
                            fgResult.SetCellCheck(vr, 0, cbState)
                        End If
                    Next
                End If
            End If
        Else
            ' Unticking also unticks every later period, so the ticked set stays a run that starts
            ' at the earliest unclosed period.
            If cbGroupement.SelectedIndex = 0 Then
                If fgResult.Rows(r).IsNode Then
                    ChangeNodeItemsState(r, cbState)
                Else
                    myRow = r + 1
                    ' Unticks the rows below up to the next node row or the last data row. For
                    ' example, unticking February also unticks March of the same store.
                    While (myRow <= lastDataRow) AndAlso Not fgResult.Rows(myRow).IsNode
                        fgResult.SetCellCheck(myRow, 0, cbState)
                        myRow += 1
                    End While
                End If
            Else
                If fgResult.Rows(r).IsNode Then
                    ' Unticking a date node unticks that node and every later date node.
                    For vr As Integer = r To lastDataRow
                        If fgResult.Rows(vr).IsNode Then
                            ChangeNodeItemsState(vr, cbState)
                        End If
                    Next
                Else
                    myMagId = CInt(fgResult.Item(r, colDef.idMag))

                    For vr = r + 1 To lastDataRow
                        ' Unticks the same store's later rows in every following date group.
                        If Not fgResult.Rows(vr).IsNode AndAlso CInt(fgResult.Item(vr, colDef.idMag)) = myMagId Then
                            fgResult.SetCellCheck(vr, 0, cbState)
                        End If
                    Next
                End If
            End If
        End If
        Return True
    End Function

    Private Sub ChangeNodeItemsState(nodeRow As Integer, cbState As CheckEnum)
        ' Walks upward from the node's last row and stops at the first closed row. The node row
        ' itself is reached only when none of its rows is closed, and a node whose last row is
        ' closed gets no ticks at all.
        For vr As Integer = fgResult.Rows(nodeRow).Node.GetCellRange.BottomRow To fgResult.Rows(nodeRow).Node.GetCellRange.TopRow Step -1
            If RowIsCloturee(vr) Then
                Exit For
            End If
            fgResult.SetCellCheck(vr, 0, cbState)
        Next
    End Sub


    ''' <summary>
    ''' Does nothing when no row is ticked; otherwise the user must confirm the mode-specific
    ''' warning before anything is closed.
    ''' </summary>
    Private Sub StartCloture()
        If HasRowChecked() Then
            Select Case _clotureMode
                Case clotureMode.jour
                    If SyvozaMessage.Show("Attention, la clôture fiscale est définitive.",
                                       "Si vous clôturez fiscalement ces journées, vous ne pourrez-plus dévalider les statistiques et décloturer les caisses correspondantes.",
                                       "Confirmez-vous l'opération ?",
                                       "Clôture fiscale",
                                       SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
                Case clotureMode.mois
                    If SyvozaMessage.Show("Attention, la clôture fiscale est définitive.",
                                       "Si vous clôturez fiscalement ces mois, toutes les journées seront clôturées fiscalement." & vbCrLf &
                                       "vous ne pourrez-plus dévalider les statistiques et décloturer les caisses correspondantes.",
                                       "Confirmez-vous l'opération ?",
                                       "Clôture fiscale",
                                       SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
                Case clotureMode.annee
                    If SyvozaMessage.Show("Attention, la clôture fiscale de l'exercice est définitive.",
                                          "Confirmez-vous l'opération ?",
                                          "Clôture fiscale",
                                           SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            End Select

            For Each Row As Row In CheckedRows()
                ' Node rows are group headers, so only data rows carry a store and date to close.
                If Not Row.IsNode Then
                    Select Case _clotureMode
                        Case clotureMode.jour
                            ClotureMgr.ClotureFiscaleJour(CDate(Row.Item(colDef.dateDebut)), CInt(Row.Item(colDef.idMag)))
                        Case clotureMode.mois
                            ClotureMgr.ClotureFiscaleMois(CDate(Row.Item(colDef.dateDebut)), CInt(Row.Item(colDef.idMag)))
                        Case clotureMode.annee
                            ' Yearly closing needs only the store, because ClotureMgr targets the
                            ' previous fiscal year.
                            ClotureMgr.ClotureFiscaleExercicePrecedent(CInt(Row.Item(colDef.idMag)))
                    End Select
                End If
            Next

            If _clotureMode = clotureMode.annee Then

                ' Re-checks every store in the selector, not only the selected ones, to decide
                ' whether the whole previous year is now closed.
                Dim myResult = ClotureMgr.GetInfoClotureExercicePrecedent(gMagSelector.ElemIdList)


                Dim cpt = myResult.Where(Function(x) x.isCloture = False).Count
                ' The count is converted to Boolean, so any nonzero number of unclosed stores
                ' takes this branch.
                If cpt Then
                    SyvozaMessage.Show("Il reste " & cpt & " magasins à clôturer pour l'exercice précédent.",
                                "Clôture fiscale")
                Else
                    ' The last closing date is stored only once no store is left open for the
                    ' previous year.
                    ClotureMgr.SetLastClotureDate(Now)
                    SyvozaMessage.Show("Tous les magasins de l'exercice précédent sont maintenant clôturés.",
                                       "Vous avez l'obligation légale d'archiver vos données pour chaque exercice.",
                                       "Lancez l'archivage depuis le menu de Syvoza Server sur votre serveur Syvoza",
                                       "Clôture fiscale")
                End If
            End If
            ' Searches again so the grid shows the new closed state and the ticks are cleared.
            ProcessStartSearch()
        End If
    End Sub

    Private Sub OptionsChanged()
        ' Each radio button is tested separately, so the last checked one among day, month and
        ' year sets the mode.
        If rbMois.Checked Then
            _clotureMode = clotureMode.mois
        End If
        If rbJour.Checked Then
            _clotureMode = clotureMode.jour
        End If
        If rbAnnee.Checked Then
            _clotureMode = clotureMode.annee
        End If

        ' The current exercise starts at DateDebutExercice. In month mode it ends on the last day
        ' of the previous month, so the running month is never listed; in other modes it ends
        ' today.
        If rbActuel.Checked Then
            _startPeriode = ClotureMgr.DateDebutExercice
            If _clotureMode = clotureMode.mois Then
                _endPeriode = cTools.LastDayOfMonth(Now.Date.AddMonths(-1))
            Else
                _endPeriode = Now.Date
            End If
        Else
            ' The previous exercise shifts both the start and the closing dates of the current
            ' exercise back by one year.
            _startPeriode = ClotureMgr.DateDebutExercice.AddYears(-1)
            _endPeriode = ClotureMgr.DateClotureExercice.AddYears(-1)
        End If

        lblExerciceInfo.Text = String.Format("Du {0:dd/MM/yyyy} au {1:dd/MM/yyyy}", _startPeriode, _endPeriode)

        ' Skipped when IsDevSyvozaMachine is true. Otherwise, a period starting before
        ' ModuleClotureStartDate shows the warning label, and a later one hides it.
        If Not cTools.IsDevSyvozaMachine Then
            ' The button is disabled here, and EnableActionButtons keeps it disabled after later
            ' searches for the same period.
            If _startPeriode < ClotureMgr.ModuleClotureStartDate Then
                btCloture.Enabled = False
                lblWarning2018.Visible = True
            Else
                lblWarning2018.Visible = False
            End If
        End If
        ' Action buttons stay disabled until a new search is run with the changed options.
        EnableActionButtons(False)
    End Sub

    Private Sub ClearGridTTip()
        ErrorProvider1.Clear()
    End Sub

    Private Sub SetGridTTip(msg As String)
        ErrorProvider1.SetError(pbCheckInfo, msg)
    End Sub

    Private Function RowIsCloturable(ByVal r As Integer) As Boolean
        ' Reads the flag stored in the row, so for node rows it returns the value that
        ' ChangeGroupingOrder derived from their rows.
        Return CBool(fgResult.Item(r, colDef.isCloturable))
    End Function

    Private Function RowIsCloturee(ByVal r As Integer) As Boolean
        Return CBool(fgResult.Item(r, colDef.isCloture))
    End Function

    Protected Overrides Sub DoubleClickGrid(ByVal r As Integer, ByVal c As Integer)
        'Je post à dessein la possibilité de double-cliquer sur une ligne pour ouvrir le détail de stat.
    End Sub

    Private Sub rbActuel_CheckedChanged(sender As Object, e As EventArgs) Handles rbActuel.CheckedChanged
        OptionsChanged()
    End Sub

    Private Sub rbPrecedent_CheckedChanged(sender As Object, e As EventArgs) Handles rbPrecedent.CheckedChanged
        OptionsChanged()
    End Sub

    Private Sub rbJour_CheckedChanged(sender As Object, e As EventArgs) Handles rbJour.CheckedChanged
        OptionsChanged()
    End Sub

    Private Sub rbMois_CheckedChanged(sender As Object, e As EventArgs) Handles rbMois.CheckedChanged
        OptionsChanged()
    End Sub

    Private Sub rbAnnee_CheckedChanged(sender As Object, e As EventArgs) Handles rbAnnee.CheckedChanged
        OptionsChanged()
    End Sub

    Private Sub cbGroupement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupement.SelectedIndexChanged
        ' Skipped while the form is initializing, because the grid has no grouping to redo before
        ' the first search.
        If Not initializingForm Then
            ChangeGroupingOrder()
        End If
    End Sub

    Private Sub btCloture_Click(sender As Object, e As EventArgs) Handles btCloture.Click
        StartCloture()
    End Sub
End Class
