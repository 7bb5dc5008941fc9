' Runs the sales-objective entry screen at three levels: a list of stores, the twelve months of
' one store, or the days of one month for one store. Each level compares revenue from two years
' back and from the previous year with the objective for the reference period. FillGrid first adds
' the rows, then loads three passes, one per period, and SavePeriode stores each pass's date range
' before the dataset is filled. Zooming on a row opens a nested instance of this form one level
' down, and an OK result there makes the parent reload only its objective pass. At day level,
' ValidateChanges writes each changed objective through the ChangeObjectif procedure.
Imports Syvoza.slBaseGrid
Imports C1.Win.C1FlexGrid
Imports C1.Data
Imports Syvoza.detail
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmSaisieObj
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Grid column indices. The order must match the 13 descriptors in myColList and myColListJour.
    ''' CA1..NbJour1 are columns 3-6, CA2..NbJour2 are columns 7-10 and Obj/NbJour are columns
    ''' 11-12, which are the ranges SetHeaderText merges and CalculObj reads.
    ''' </summary>
    Public Enum colDef
        idLabel
        sel
        label

        CA1
        HasObs1
        Obs1
        NbJour1

        CA2
        HasObs2
        Obs2
        NbJour2

        Obj
        NbJour

        lastCol
    End Enum

    ''' <summary>
    ''' Level of the form, set by the ShowDialog overload that opens it: stores, months of one
    ''' store, or days of one month of one store.
    ''' </summary>
    Public Enum typeReqEnum
        magasin
        mois
        jour
    End Enum

    ''' <summary>
    ''' Column layout for the store and month levels, with one descriptor per colDef entry.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {New cGridColDesc("Id", cGridColDesc.gridColType.gctLong, 1),
                                                    New cGridColDesc("sel", cGridColDesc.gridColType.gctCheckBox, 4),
                                                    New cGridColDesc("LABEL", cGridColDesc.gridColType.gctString),
                                                    New cGridColDesc("Montant", cGridColDesc.gridColType.gctDouble, 2),
                                                    New cGridColDesc("Obs", cGridColDesc.gridColType.gctObs, 1),
                                                    New cGridColDesc("Commentaire", cGridColDesc.gridColType.gctString, 1),
                                                    New cGridColDesc("Nb. jours", cGridColDesc.gridColType.gctLong, 2),
                                                    New cGridColDesc("Montant", cGridColDesc.gridColType.gctDouble, 2),
                                                    New cGridColDesc("Obs", cGridColDesc.gridColType.gctObs, 1),
                                                    New cGridColDesc("Commentaire", cGridColDesc.gridColType.gctString, 1),
                                                    New cGridColDesc("Nb. jours", cGridColDesc.gridColType.gctLong, 2),
                                                    New cGridColDesc("Montant", cGridColDesc.gridColType.gctDouble, 2),
                                                    New cGridColDesc("Nb. jours", cGridColDesc.gridColType.gctLong, 2)
                                                   }
    ''' <summary>
    ''' Day-level layout. The positions of the NbJour columns hold weekday name strings instead of
    ''' day counts.
    ''' </summary>
    Private myColListJour As New List(Of cGridColDesc) From {New cGridColDesc("Id", cGridColDesc.gridColType.gctLong, 1),
                                                    New cGridColDesc("sel", cGridColDesc.gridColType.gctCheckBox, 1),
                                                    New cGridColDesc("Date", cGridColDesc.gridColType.gctLong),
                                                    New cGridColDesc("Montant", cGridColDesc.gridColType.gctDouble, 2),
                                                    New cGridColDesc("Obs", cGridColDesc.gridColType.gctObject),
                                                    New cGridColDesc("Commentaire", cGridColDesc.gridColType.gctString, 1),
                                                    New cGridColDesc("Jour", cGridColDesc.gridColType.gctString),
                                                    New cGridColDesc("Montant", cGridColDesc.gridColType.gctDouble, 2),
                                                    New cGridColDesc("Obs", cGridColDesc.gridColType.gctObject),
                                                    New cGridColDesc("Commentaire", cGridColDesc.gridColType.gctString, 1),
                                                    New cGridColDesc("Jour", cGridColDesc.gridColType.gctString),
                                                    New cGridColDesc("Montant", cGridColDesc.gridColType.gctDouble, 6),
                                                    New cGridColDesc("Jour", cGridColDesc.gridColType.gctString)
                                                   }
    Private typeReq As typeReqEnum = typeReqEnum.magasin

    ''' <summary>
    ''' refYear/refMonth give the reference period for the month and day levels, whose three column
    ''' groups cover refYear-2, refYear-1 and refYear. idMag is -1 at store level. forceOKResult is
    ''' set after a nested dialog changed objectives, so that this form also closes with OK and its
    ''' own parent refreshes.
    ''' </summary>
    Private refYear, refMonth As Integer, idMag As Integer, forceOKResult As Boolean = False

    ''' <summary>
    ''' Maps a store id to its grid row index. PrepareMagGrid builds it and FillMagGrid uses it to
    ''' place each data row.
    ''' </summary>
    Private magLineHash As New Hashtable

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        CanSaveRequest = False
        ' Two fixed rows: row 0 holds the merged group titles and row 1 holds the column titles.
        FixedRows = 2

        ' Sorting stays off so the row indices kept in magLineHash stay valid.
        fgAllowSorting = AllowSortingEnum.None
        fgAllowEdit = True

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        RequiredAccess = slBase.UserAccess.uaModifier
        ' Defaults the month picker to the first day of the current month.
        dtpMois.Value = New Date(Now.Year, Now.Month, 1)
    End Sub


    ''' <summary>
    ''' Store-level entry: the user chooses the period and the stores, then searches.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        refYear = 0
        refMonth = 0
        idMag = -1
        MyBase.Text = "Saisie des objectifs de vente"
        typeReq = typeReqEnum.magasin
        ColList = myColList
        btOK.Visible = False
        lblMag.Visible = False
        gbPeriode.Visible = True

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Month-level entry for one store and year. The period comes from the arguments, so the period
    ''' box and search button are hidden.
    ''' </summary>
    Public Overloads Function ShowDialog(idMag As Integer, nomMag As String, annee As Integer) As DialogResult
        refYear = annee
        refMonth = 0
        Me.idMag = idMag
        MyBase.Text = "Saisie des objectifs de vente " & CStr(annee)
        typeReq = typeReqEnum.mois
        ColList = myColList
        btOK.Visible = False
        lblMag.Visible = True
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        dtpAnnee.Value = New Date(annee, 1, 1)
        AutoSearch = True

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Day-level entry for one store and month. It swaps in the day column layout and hides the
    ''' calculation button.
    ''' </summary>
    Public Overloads Function ShowDialog(idMag As Integer, nomMag As String, mois As Integer, annee As Integer) As DialogResult
        refYear = annee
        refMonth = mois
        Me.idMag = idMag
        MyBase.Text = "Saisie des objectifs de vente " & MonthName(mois) & " " & CStr(annee)
        typeReq = typeReqEnum.jour
        ColList = myColListJour
        lblMag.Visible = True
        gbPeriode.Visible = False
        btSearch.Visible = False
        lblMag.Text = nomMag
        dtpAnnee.Value = New Date(annee, 1, 1)
        btCalcul.Visible = False
        AutoSearch = True

        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        SetIcon(My.Resources.obj_16)
    End Sub

    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' VB's And binds tighter than Or, so this reads (store level And month radio) Or month
        ' level. Calculation is therefore never enabled at day level, or at store level with the
        ' year radio.
        btCalcul.Enabled = enable And (typeReq = typeReqEnum.magasin And rbMois.Checked Or typeReq = typeReqEnum.mois)
    End Sub

    ''' <summary>
    ''' Adds the top-row styling on top of the base grid: a double-height bold row 0 that allows
    ''' merging, and the label title in row 1 for the store and month levels.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        Dim r As Row

        MyBase.PrepareGrid()

        'titres ligne du haut
        Select Case typeReq
            Case typeReqEnum.magasin
                fgResult(1, 2) = "Magasin"
            Case typeReqEnum.mois
                fgResult(1, 2) = "Mois"
        End Select

        'titres colonnes fusionnées
        r = fgResult.Rows(0)
        r.AllowMerging = True
        r.Height = fgResult.Rows.DefaultSize * 2
        r.TextAlign = TextAlignEnum.CenterCenter
        r.Style.Font = New Font(r.Style.Font, FontStyle.Bold)
        If typeReq = typeReqEnum.magasin Then
            SetHeaderText()
        End If

        fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Writes the same title into every cell of a group in row 0, so the row-level merging shows
    ''' one caption over columns 3-6, 7-10 and 11-12.
    ''' </summary>
    Private Sub SetHeaderText()
        Dim rg As CellRange

        rg = fgResult.GetCellRange(0, 3, 0, 6)
        rg.Data = "C.A. " & GetColTitle(0)
        rg = fgResult.GetCellRange(0, 7, 0, 10)
        rg.Data = "C.A. " & GetColTitle(1)
        rg = fgResult.GetCellRange(0, 11, 0, 12)
        rg.Data = "Obj " & GetColTitle(2)
    End Sub

    ''' <summary>
    ''' colNumber 0, 1 and 2 map to year offsets -2, -1 and 0. For example, with the year radio on
    ''' 2024 the titles are 2022, 2023 and 2024. In month mode on March 2024, column 0 gives the
    ''' March month name followed by 2022.
    ''' </summary>
    Private Function GetColTitle(colNumber As Integer) As String
        Select Case typeReq
            Case typeReqEnum.magasin
                If rbAnnee.Checked Then
                    Return CStr(dtpAnnee.Value.Year - 2 + colNumber)
                Else
                    Return MonthName(dtpMoisMonth) & " " & CStr(dtpMoisYear - 2 + colNumber)
                End If
            Case typeReqEnum.mois
                Return CStr(refYear - 2 + colNumber)
            Case typeReqEnum.jour
                Return MonthName(refMonth) & " " & CStr(refYear - 2 + colNumber)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Adds the rows first, points both data views at the table views for the current level, then
    ''' loads the three passes. Day level sorts the objective view on periode, which the Find call
    ''' in ValidateChanges relies on.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim lineCount As Integer

        SetHeaderText()

        Select Case typeReq
            Case typeReqEnum.magasin
                lineCount = PrepareMagGrid()
                dvStatCA.TableViewName = "StatCAMag"
                dvStatObj.TableViewName = "StatObjMag"
                FillMagGrid()
            Case typeReqEnum.mois
                lineCount = PrepareMonthGrid()
                dvStatCA.TableViewName = "StatCAMois"
                dvStatObj.TableViewName = "StatObjMois"
                FillDayMonthGrid()
            Case typeReqEnum.jour
                lineCount = PrepareDayGrid()
                dvStatCA.TableViewName = "StatCAJour"
                dvStatObj.TableViewName = "StatObjJour"
                dvStatObj.Sort = "periode"
                FillDayMonthGrid()
        End Select

        Return lineCount
    End Function


    ''' <summary>
    ''' Adds one row per selected store, keeping its id in column 0 and its name in the label
    ''' column. Hashtable.Add throws if the same id appears twice.
    ''' </summary>
    Private Function PrepareMagGrid() As Integer
        Dim selView As C1.Data.C1DataView = gMagSelector.SelectedElemList, c As Integer, row As C1DataRow, r As Row, rg As CellRange

        'lignes
        magLineHash.Clear()
        For c = 0 To selView.Count - 1
            row = selView.Item(c)
            r = fgResult.Rows.Add
            r(colDef.idLabel) = row("id")
            r(colDef.label) = row("raison_sociale")
            magLineHash.Add(CInt(row("id")), r.Index)
        Next

        'mettre a zero les valeurs monétaires
        rg = fgResult.GetCellRange(FixedRows, 3, fgResult.Rows.Count - FixedRows + 1, 12)
        rg.Data = 0

        Return gMagSelector.ElemCount
    End Function


    ''' <summary>
    ''' Pass 0 loads revenue from two years back, pass 1 loads the previous year and pass 2 loads
    ''' the objective. With refreshObjOnly the loop starts at pass 2, which is what the callers use
    ''' after a nested dialog changed objectives.
    ''' </summary>
    Private Sub FillMagGrid(Optional refreshObjOnly As Boolean = False)
        Dim c As Integer, i As C1DataRow, r As Row, vStart As Integer, vEnd As Integer, tabName(0) As String, fc As New C1.Data.FilterConditions, dv As C1.Data.C1DataView
        Dim l As Integer

        vStart = If(refreshObjOnly, 2, 0) 'au cas ou on force le refresh de l'objectif
        vEnd = 2
        For c = vStart To vEnd
            SavePeriode(c)

            BeginDatabaseSearch()

            ' The dataset is cleared and filled with just this pass's table view, so the data view
            ' only holds rows for the period SavePeriode just stored.
            DSStatObjCA.Clear()

            If c = 2 Then
                dv = dvStatObj
            Else
                dv = dvStatCA
            End If

            tabName(0) = dv.TableViewName

            DSStatObjCA.Fill(tabName)

            EndDatabaseSearch()

            For l = 0 To dv.Count - 1
                ' Floating division gives a fraction between 0 and 1. dv.Count is at least 1
                ' inside the loop, so the division never sees zero.
                StepProgressBar(l / dv.Count)

                i = dv.Item(l)
                r = fgResult.Rows(CInt(magLineHash(CInt(i("id")))))
                Select Case c
                    Case 0
                        r(colDef.CA1) = i("CA")
                        r(colDef.NbJour1) = i("NbJour")
                    Case 1
                        r(colDef.CA2) = i("CA")
                        r(colDef.NbJour2) = i("NbJour")
                    Case 2
                        r(colDef.Obj) = i("CA")
                        r(colDef.NbJour) = i("NbJour")
                End Select
            Next
        Next

        SetStatusInfo("")

        StepProgressBar(0)
    End Sub


    ''' <summary>
    ''' Month level uses month numbers 1-12 as row ids. FillDayMonthGrid matches the data's Periode
    ''' against them, and zoom and calculation pass them on.
    ''' </summary>
    Private Function PrepareMonthGrid() As Integer
        Dim r As Row, c As Integer, rg As CellRange

        'lignes
        For c = 1 To 12
            r = fgResult.Rows.Add
            r(colDef.idLabel) = c
            r(colDef.label) = MonthName(c)
        Next

        'mettre a zero les valeurs monétaires
        rg = fgResult.GetCellRange(FixedRows, 3, fgResult.Rows.Count - FixedRows + 1, 12)
        rg.Data = 0

        Return 12
    End Function


    Private Function PrepareDayGrid() As Integer
        ' February always gets 29 rows, so a leap day from any of the three years has a row.
        Dim daysCount As Integer = System.DateTime.DaysInMonth(refYear, refMonth), c As Integer, r As Row
        If refMonth = 2 Then daysCount = 29
        'lignes
        For c = 1 To daysCount
            r = fgResult.Rows.Add
            r(colDef.idLabel) = c
            r(colDef.label) = c
            ' New Date throws for a day the year lacks, and the catch then blanks that cell
            ' instead of showing 0. For February of 2025, day 29 leaves Obj (2025) and CA1 (2023)
            ' as Nothing, while CA2 (2024, a leap year) gets 0 and a weekday name.
            Try
                'massacre
                r(colDef.NbJour) = WeekdayName(Weekday(New Date(refYear, refMonth, c), FirstDayOfWeek.Monday), True)
                r(colDef.Obj) = 0
            Catch ex As Exception
                r(colDef.Obj) = Nothing
            End Try

            Try
                'massacre
                r(colDef.NbJour2) = WeekdayName(Weekday(New Date(refYear - 1, refMonth, c), FirstDayOfWeek.Monday), True)
                r(colDef.CA2) = 0
            Catch ex As Exception
                r(colDef.CA2) = Nothing
            End Try
            Try
                'massacre
                r(colDef.NbJour1) = WeekdayName(Weekday(New Date(refYear - 2, refMonth, c), FirstDayOfWeek.Monday), True)
                r(colDef.CA1) = 0
            Catch ex As Exception
                r(colDef.CA1) = Nothing
            End Try
        Next

        Return daysCount
    End Function


    ''' <summary>
    ''' Runs the same three passes as FillMagGrid, with the fill filtered on this form's store. Each
    ''' data row is placed by matching its Periode, a month or day number, against column 0.
    ''' </summary>
    Private Sub FillDayMonthGrid(Optional refreshObjOnly As Boolean = False)
        Dim c As Integer, i As C1DataRow, r As Row
        Dim tabName(0) As String, fc As New C1.Data.FilterConditions
        Dim vStart As Integer, vEnd As Integer, dv As C1.Data.C1DataView
        Dim l As Integer, periode As Integer, llig As Integer

        vStart = If(refreshObjOnly, 2, 0) 'au cas ou on force le refresh de l'objectif
        vEnd = 2
        For c = vStart To vEnd
            SavePeriode(c)

            BeginDatabaseSearch()

            DSStatObjCA.Clear()

            If c = 2 Then
                dv = dvStatObj
            Else
                dv = dvStatCA
            End If

            tabName(0) = dv.TableViewName

            fc.Add(New C1.Data.FilterCondition(DSStatObjCA, dv.TableViewName, "idMag = " & CStr(idMag)))

            DSStatObjCA.Fill(fc, tabName)

            EndDatabaseSearch()

            For l = 0 To dv.Count - 1
                StepProgressBar(l / dv.Count)

                i = dv.Item(l)
                periode = CInt(i("Periode"))
                ' Arguments: case-sensitive, full-match search from the first data row in column
                ' 0, without wrapping. Periode 3 at month level finds the March row.
                llig = fgResult.FindRow(CStr(periode), FixedRows, 0, True, True, False)
                r = fgResult.Rows(llig)
                Select Case c
                    Case 0
                        r(colDef.CA1) = i("CA")
                        ' At month level the data carries day counts. At day level those columns
                        ' hold weekday names, so the comment is stored instead and its flag is set
                        ' when the comment is non-empty, which is what MouseEnterCell checks.
                        If typeReq = typeReqEnum.mois Then
                            r(colDef.NbJour1) = i("NbJour")
                        Else
                            r(colDef.HasObs1) = i("Commentaire").ToString.Length <> 0
                            r(colDef.Obs1) = i("Commentaire")
                        End If
                    Case 1
                        r(colDef.CA2) = i("CA")
                        If typeReq = typeReqEnum.mois Then
                            r(colDef.NbJour2) = i("NbJour")
                        Else
                            r(colDef.HasObs2) = i("Commentaire").ToString.Length <> 0
                            r(colDef.Obs2) = i("Commentaire")
                        End If
                    Case 2
                        r(colDef.Obj) = i("CA")
                        ' At day level the objective pass leaves the weekday name in NbJour
                        ' untouched.
                        If typeReq = typeReqEnum.mois Then
                            r(colDef.NbJour) = i("NbJour")
                        End If
                End Select
            Next
        Next

        SetStatusInfo("")

        StepProgressBar(0)
    End Sub


    ''' <summary>
    ''' numPeriode 0-2 selects the year offset -2..0, matching the column groups. For example, day
    ''' level for March 2024 with numPeriode 1 stores March 1-31, 2023.
    ''' </summary>
    Private Sub SavePeriode(numPeriode As Integer)
        Select Case typeReq
            Case typeReqEnum.magasin
                If rbAnnee.Checked Then
                    Utils.StoreDateRange(cTools.FirstDayOfYear(dtpAnnee.Value.Year + numPeriode - 2), cTools.LastDayOfYear(dtpAnnee.Value.Year + numPeriode - 2))
                Else
                    Utils.StoreDateRange(cTools.FirstDayOfMonth(dtpMoisMonth, dtpMoisYear + numPeriode - 2), cTools.LastDayOfMonth(dtpMoisMonth, dtpMoisYear + numPeriode - 2))
                End If
            Case typeReqEnum.mois
                Utils.StoreDateRange(cTools.FirstDayOfYear(refYear + numPeriode - 2), cTools.LastDayOfYear(refYear + numPeriode - 2))
            Case typeReqEnum.jour
                Utils.StoreDateRange(cTools.FirstDayOfMonth(refMonth, refYear + numPeriode - 2), cTools.LastDayOfMonth(refMonth, refYear + numPeriode - 2))
        End Select
    End Sub


    ''' <summary>
    ''' Opens a fresh instance one level down, using column 0 as the id and column 2 as the label. A
    ''' store row opens months for the year radio or days for the month radio, a month row opens its
    ''' days, and day rows have no deeper level.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(gridRow As Row)
        Using dtb As New frmSaisieObj
            Select Case typeReq
                Case typeReqEnum.magasin
                    Dim r As DialogResult
                    If rbAnnee.Checked Then
                        r = dtb.ShowDialog(CInt(gridRow(0)), CStr(gridRow(2)), dtpAnnee.Value.Year)
                    Else
                        r = dtb.ShowDialog(CInt(gridRow(0)), CStr(gridRow(2)), dtpMoisMonth, dtpMoisYear)
                    End If
                    If r = DialogResult.OK Then
                        ' Total rows are removed before the objective pass is reloaded, and
                        ' computed again afterwards.
                        ClearTotalRows()
                        FillMagGrid(refreshObjOnly:=True)
                        ComputeTotal()
                        fgResult.AutoSizeCols()
                    End If
                Case typeReqEnum.mois
                    If dtb.ShowDialog(idMag, lblMag.Text, CInt(gridRow(0)), refYear) = DialogResult.OK Then
                        FillDayMonthGrid(refreshObjOnly:=True)
                        ComputeTotal()
                        fgResult.AutoSizeCols()
                        'prevenir de la modif
                        forceOKResult = True
                    End If
            End Select
        End Using
    End Sub


    ''' <summary>
    ''' Collects the checked rows and passes their ids plus their two past revenue columns (3 and 7)
    ''' to the calculation dialog. On OK, only the objective pass is reloaded.
    ''' </summary>
    Private Sub CalculObj()
        Dim m As System.Array, idx As Integer

        Using dtb As New frmCalculObj
            If typeReq = typeReqEnum.magasin Then
                'saisies objectif sur 1 mois

                Dim idList As New cKeyedList, row As Row, r As DialogResult

                ' At store level the list maps each store id to its name. Nothing is computed
                ' unless at least one store is checked.
                For Each row In CheckedRows()
                    idList.Add(CInt(row(0)), CStr(row(2)))
                Next

                If idList.Count = 0 Then
                    SyvozaMessage.Show("Vous devez sélectionner au moins un magasin dans la liste", "Calcul des objectifs de vente", SyvozaMessageBoxButtons.smbOK, System.Windows.Forms.MessageBoxIcon.Error)
                    Return
                End If

                ' The array is stores x 1 x 2, where the last index is 0 for revenue two years
                ' back and 1 for the previous year. With the year radio, r stays at its default
                ' and nothing is reloaded, and the button is disabled in that case anyway.
                If Not rbAnnee.Checked Then
                    m = Array.CreateInstance(GetType(Double), idList.Count, 1, 2)
                    idx = 0
                    For Each row In CheckedRows()
                        m.SetValue(row(3), idx, 0, 0)
                        m.SetValue(row(7), idx, 0, 1)
                        idx += 1
                    Next
                    r = dtb.ShowDialog(dtpMoisMonth, dtpMoisYear, idList, m)
                End If
                If r = DialogResult.OK Then
                    ClearTotalRows()
                    FillMagGrid(refreshObjOnly:=True)
                    ComputeTotal()
                    fgResult.AutoSizeCols()
                End If
            Else
                'saisies objectif sur 12 mois
                Dim idList As New ArrayList, r As DialogResult, row As Row

                For Each row In CheckedRows()
                    idList.Add(CInt(row(0)))
                Next

                If idList.Count = 0 Then
                    SyvozaMessage.Show("Vous devez sélectionner au moins un mois dans la liste", "Calcul des objectifs de vente", SyvozaMessageBoxButtons.smbOK, System.Windows.Forms.MessageBoxIcon.Error)
                    Return
                End If
                ' At month level the array shape is 1 x months x 2, with the same meaning for the
                ' last index.
                m = Array.CreateInstance(GetType(Double), 1, idList.Count, 2)
                idx = 0
                For Each row In CheckedRows()
                    m.SetValue(row(3), 0, idx, 0)
                    m.SetValue(row(7), 0, idx, 1)
                    idx += 1
                Next
                r = dtb.ShowDialog(idList, refYear, idMag, lblMag.Text, m)
                If r = DialogResult.OK Then
                    FillDayMonthGrid(refreshObjOnly:=True)
                    ComputeTotal()
                    fgResult.AutoSizeCols()
                    'prevenir de la modif
                    forceOKResult = True
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Compares each row's objective with the stored one, found by Find on the periode sort set in
    ''' FillGrid. It calls ChangeObjectif only when a stored value differs, or when there is no
    ''' stored value and the grid holds a non-zero one. For example, stored 1500 and entered 1800 is
    ''' written, while no stored row and 0 is skipped. The date uses refYear/refMonth with the row
    ''' id as the day, so it fits the day level.
    ''' </summary>
    Private Sub ValidateChanges()
        Dim r As Integer, id As Integer, vDv As Integer, vObjDouble As Double

        Using vProc As New slConnect.cProcExec("ChangeObjectif")
            ' The parameters are declared once with placeholder values, and each row only changes
            ' date and obj before Exec.
            vProc.AddParam("idMag", idMag)
            vProc.AddParam("date", Now())
            vProc.AddParam("obj", 0D)
            For r = firstDataRow To lastDataRow
                id = CInt(fgResult(r, colDef.idLabel))
                vDv = dvStatObj.Find(id)
                vObjDouble = CDbl(fgResult(r, colDef.Obj))
                If (vDv >= 0 AndAlso CDbl(dvStatObj(vDv)("CA")) <> vObjDouble) OrElse (vDv < 0 AndAlso vObjDouble <> 0) Then
                    'modifie
                    vProc.ChangeParamValue("date", New Date(refYear, refMonth, id))
                    vProc.ChangeParamValue("obj", vObjDouble)
                    vProc.Exec()
                End If
            Next
        End Using

        ' Setting DialogResult closes the modal form with OK, so the parent reloads its
        ' objectives.
        DialogResult = DialogResult.OK
    End Sub


    ''' <summary>
    ''' Store-specific levels add the store name under the title.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Select Case typeReq
            Case typeReqEnum.magasin
                Return Text
            Case typeReqEnum.mois, typeReqEnum.jour
                Return Text & vbNewLine & lblMag.Text
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Report header rows are only built at store level, from the selector title and the chosen
    ''' period.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        If typeReq = typeReqEnum.magasin Then
            headerTable = cp.PrepareHeaderTable
            headerTable.Cells(0, 0).Text = "Magasins: " & gMagSelector.Title
            If rbAnnee.Checked Then
                headerTable.Cells(1, 0).Text = "Année: " & CStr(dtpAnnee.Value.Year)
            Else
                headerTable.Cells(1, 0).Text = "Mois: " & MonthName(dtpMoisMonth) & " " & CStr(dtpMoisYear)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables only the picker that matches the checked radio. Calculation is only offered for a
    ''' single month.
    ''' </summary>
    Private Sub ChangePeriode()
        dtpAnnee.Enabled = rbAnnee.Checked
        dtpMois.Enabled = rbMois.Checked
        btCalcul.Enabled = rbMois.Checked
    End Sub

    ''' <summary>
    ''' Shows the stored comment as a tooltip when hovering over a comment flag cell that is true.
    ''' Fixed rows are skipped.
    ''' </summary>
    Protected Overrides Sub MouseEnterCell(row As Integer, col As Integer)
        If row >= FixedRows Then
            If col = colDef.HasObs1 AndAlso CBool(fgResult(row, colDef.HasObs1)) Then tTip.SetToolTip(fgResult, CStr(fgResult(row, colDef.Obs1)))
            If col = colDef.HasObs2 AndAlso CBool(fgResult(row, colDef.HasObs2)) Then tTip.SetToolTip(fgResult, CStr(fgResult(row, colDef.Obs2)))
        End If
    End Sub

    Private Sub fgResult_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.AfterEdit
        ' Ticking the selection column does not change any amount, so totals are recomputed only
        ' for other edits.
        If e.Col <> colDef.sel Then ComputeTotal()
    End Sub

    ''' <summary>
    ''' Month and year of the month picker, used for period ranges, titles and the nested dialogs.
    ''' </summary>
    Private ReadOnly Property dtpMoisMonth As Integer
        Get
            Return CDate(dtpMois.Value).Month
        End Get
    End Property

    Private ReadOnly Property dtpMoisYear As Integer
        Get
            Return CDate(dtpMois.Value).Year
        End Get
    End Property

    ''' <summary>
    ''' Changing the period disables the action buttons, so they cannot act on a grid loaded for
    ''' another period until the next search.
    ''' </summary>
    Private Sub rbAnnee_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAnnee.CheckedChanged
        ChangePeriode()
        EnableActionButtons(False)
    End Sub
    Private Sub rbMois_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMois.CheckedChanged
        ChangePeriode()
        EnableActionButtons(False)
    End Sub

    Private Sub dtpAnnee_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpAnnee.ValueChanged
        EnableActionButtons(False)
    End Sub
    Private Sub dtpMois_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpMois.ValueChanged
        EnableActionButtons(False)
    End Sub
    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ValidateChanges()
    End Sub

    Private Sub frmSaisieObj_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Forces OK even when the form is closed another way, so a parent still refreshes after
        ' nested changes.
        If forceOKResult Then
            DialogResult = DialogResult.OK
        End If
    End Sub
    Private Sub frmSaisieObj_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F8 saves only when the OK button is shown.
        If e.KeyCode = Keys.F8 AndAlso btOK.Visible Then
            ValidateChanges()
        End If
    End Sub

    Private Sub btCalcul_Click(sender As Object, e As EventArgs) Handles btCalcul.Click
        CalculObj()
    End Sub
End Class
