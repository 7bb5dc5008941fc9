' Computes daily sales objectives for one or more stores over one or more months of a year and
' writes one objective per day through stored procedures. A ShowDialog overload loads the year,
' months, stores and turnover array, sets up the controls, then fills a weekday-coefficient grid
' from last year's statistics. The user copies or edits coefficients in grid row 3 and picks
' either a fixed amount or a growth percentage. OK or F8 runs CalculObj, which validates the input
' and calls RepartObjMois (split by weekday coefficients) or RepartObjJourMois (day-by-day copy of
' a reference month) for each month and store. Row 3, the percentage and the keep-coefficient
' choice are saved as dialog options.
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmCalculObj


    ''' <summary>
    ''' Target year; the reference years N-1 and N-2 are derived from it.
    ''' </summary>
    Private year As Integer
    ''' <summary>
    ''' Month numbers in the same order as the second index of CAData.
    ''' </summary>
    Private monthList As New List(Of Integer)
    Private magKList As New cKeyedList
    ''' <summary>
    ''' Turnover indexed (store position in magKList, month position in monthList, year index),
    ''' where year index 0 is N-2 and 1 is N-1, as CalculObj maps rbN2 and rbN1.
    ''' </summary>
    Private CAData As Array
    ''' <summary>
    ''' idMag to per-store weekday coefficients from last year; built only when several stores are
    ''' shown, and only slots 0 to 6 are used.
    ''' </summary>
    Private CoefData As Hashtable
    ''' <summary>
    ''' Reused for every zero-turnover prompt raised by RepartObjMois.
    ''' </summary>
    Private frmEnterObj As New frmCalculObjCoef

    ''' <summary>
    ''' One month, one or more stores; with several stores the amount option is removed and
    ''' per-store coefficients are prepared.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal mois As Integer, _
                                         ByVal annee As Integer, _
                                         ByVal magKList As slCommun.cKeyedList, _
                                         ByVal CAData As Array _
                                         ) As DialogResult
        Dim nomMag As String
        Dim colMagNoms As cStringSeparator
        Dim idMag As Integer

        Me.CAData = CAData

        lblAnnee.Text = annee
        Me.year = annee

        lblMois.Text = MonthName(mois)
        monthList.Add(mois)

        Me.magKList = magKList


        colMagNoms = New cStringSeparator(",")

        For Each nomMag In magKList.Values
            colMagNoms.AddElement(nomMag)
        Next

        lblMag.Text = colMagNoms.Build
        tTip.SetToolTip(lblMag, lblMag.Text)

        If magKList.Count > 1 Then
            DisableAmount()

            ' Each store gets an empty coefficient array that FillData(1) fills and normalizes.
            CoefData = New Hashtable
            For Each idMag In magKList.Keys
                CoefData.Add(idMag, New Double(7) {})
            Next
            lblEnterCoef.Text &= (vbCrLf & "Attention, ces coefficients seront utilisés pour tous les magasins")
        Else
            ' A single store can prefill the amount with its N-1 turnover for the month.
            tbMontant.Value = CDbl(CAData.GetValue(0, 0, 1))
            tbMontant.SelectAll()
            chkKeepCoef.Visible = False
            ' The keep-coefficient checkbox is hidden, so the coefficient panel moves up into its
            ' place.
            pnlCoefTable.Top = chkKeepCoef.Top
        End If

        InitRepartTable()
        InitRefYears()

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' One store, one or more months; several months remove the amount option, since one amount
    ''' cannot cover them.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal listMonth As ArrayList, _
                                         ByVal annee As Integer, _
                                         ByVal idMag As Integer, _
                                         ByVal magName As String, _
                                         ByVal CAData As Array _
                                         ) As DialogResult
        Dim num As Integer
        Dim colMois As cStringSeparator

        Me.CAData = CAData

        lblAnnee.Text = annee
        Me.year = annee

        colMois = New cStringSeparator(", ")
        For Each num In listMonth
            colMois.AddElement(MonthName(num))
            monthList.Add(num)
        Next
        lblMois.Text = colMois.Build
        tTip.SetToolTip(lblMois, lblMois.Text)


        If monthList.Count > 1 Then
            DisableAmount()
        Else
            tbMontant.Value = CDbl(CAData.GetValue(0, 0, 1))
            tbMontant.SelectAll()
        End If

        lblMag.Text = magName
        ' magKList gets one entry here, so store position 0 in CAData is this store.
        magKList.Add(idMag, magName)

        chkKeepCoef.Visible = False
        pnlCoefTable.Top = chkKeepCoef.Top

        InitRepartTable()
        InitRefYears()

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' rbN1 and rbN2 show N-1 and N-2; CalculObj maps rbN2 to year index 0 and any other choice to
    ''' 1.
    ''' </summary>
    Private Sub InitRefYears()
        rbN1.Text = year - 1
        rbN2.Text = year - 2
    End Sub

    ''' <summary>
    ''' The reference-year group only matters for the percentage, which is applied to a past year's
    ''' turnover.
    ''' </summary>
    Private Sub ChangeRefSelection()
        tbMontant.Enabled = rbMontant.Checked
        tbPourcent.Enabled = rbPourcent.Checked

        gbAnneeRef.Enabled = rbPourcent.Checked
    End Sub


    ''' <summary>
    ''' Forces percentage mode and focuses the percentage box so typing replaces its content.
    ''' </summary>
    Private Sub DisableAmount()
        rbMontant.Visible = False
        tbMontant.Visible = False

        rbPourcent.Checked = True

        ActiveControl = tbPourcent
        tbPourcent.SelectAll()
    End Sub


    ''' <summary>
    ''' Row 1 gets the coefficients of the whole previous year and row 2 those of the same month
    ''' last year; both are read-only, and row 3 is the editable target that RepartObjMois reads.
    ''' </summary>
    Private Sub InitRepartTable()
        Dim annee As Integer
        Dim numMois As Integer

        annee = year - 1

        fgRepart.Rows(1).AllowEditing = False
        fgRepart.Item(1, 0) = "Année " & annee
        ' The range is stored just before FillData reloads the statistics for this row.
        Utils.StoreDateRange(cTools.FirstDayOfYear(annee), _
                             cTools.LastDayOfYear(annee))
        FillData(1)

        fgRepart.Rows(2).AllowEditing = False
        ' A month row only exists for a single month; otherwise row 2 stays empty and its copy
        ' button is disabled.
        If monthList.Count = 1 Then
            numMois = monthList(0)
            fgRepart.Item(2, 0) = MonthName(numMois, True) & " " & annee
            Utils.StoreDateRange(cTools.FirstDayOfMonth(numMois, annee), _
                                 cTools.LastDayOfMonth(numMois, annee))
            FillData(2)
        Else
            fgRepart.Item(2, 0) = ""
            btReportMonth.Enabled = False
            lblRepartExplMois.Visible = False
        End If


        fgRepart.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Sums, for each weekday, the turnover divided by the day count over all rows for the shown
    ''' stores, then writes each weekday total divided by the smallest non-zero total into the grid
    ''' row.
    ''' </summary>
    Private Sub FillData(ByVal numRow As Integer)
        Dim numCol As Integer
        Dim day As Integer
        Dim numDay As Integer
        Dim jourTotal(7) As Double
        Dim row As Row
        Dim idMag As Integer
        Dim colIdMag As cStringSeparator
        Dim filter As C1.Data.FilterCondition
        Dim minSem As Double

        row = fgRepart.Rows(numRow)

        For numCol = 0 To 6
            jourTotal(numCol) = 0
        Next

        colIdMag = New cStringSeparator(", ")
        For Each idMag In magKList.Keys
            colIdMag.AddElement(idMag)
        Next

        DSStatCAJourSem.Clear()
        filter = New C1.Data.FilterCondition(DSStatCAJourSem, _
                                     dvStatCAJourSem.TableViewName, _
                                     String.Format("idMag in ({0})", colIdMag.Build))
        DSStatCAJourSem.Fill(filter, False)


        For numCol = 0 To dvStatCAJourSem.Count - 1
            ' jour Mod 7 gives slot 0 to 6, and slot n goes to grid column n + 1.
            day = CInt(dvStatCAJourSem(numCol).Item("jour")) Mod 7
            numDay = dvStatCAJourSem(numCol).Item("nbrJour")
            ' Rows with no counted days add nothing, which avoids a division by zero.
            If numDay <> 0 Then
                jourTotal(day) += CDbl(dvStatCAJourSem(numCol).Item("CA")) / numDay
            End If

            ' On the yearly row with several stores, each store's own weekday averages are kept
            ' for KeepMagCoef.
            If numRow = 1 AndAlso CoefData IsNot Nothing Then
                idMag = dvStatCAJourSem(numCol).Item("idMag")
                If numDay <> 0 Then
                    CType(CoefData.Item(idMag), Double())(day) = CDbl(dvStatCAJourSem(numCol).Item("CA")) / numDay
                End If

            End If

        Next

        ' Example: totals 200, 100 and 150 with minimum 100 give 2, 1 and 1.5; if every total is
        ' 0, each coefficient is 1.
        minSem = GetMin(jourTotal)

        If minSem = 0 Then
            For day = 1 To 7
                row.Item(day) = 1
            Next
        Else
            For day = 1 To 7
                row.Item(day) = Round(jourTotal(day - 1) / minSem, 2)
            Next
        End If

        ' Each store's coefficients are normalized the same way, by that store's own smallest
        ' non-zero value.
        If numRow = 1 AndAlso CoefData IsNot Nothing Then

            For Each idMag In magKList.Keys
                minSem = GetMin(CType(CoefData.Item(idMag), Double()))
                If minSem = 0 Then
                    For day = 0 To 6
                        CType(CoefData.Item(idMag), Double())(day) = 1
                    Next
                Else
                    For day = 0 To 6
                        CType(CoefData.Item(idMag), Double())(day) = Round(CType(CoefData.Item(idMag), Double())(day) / minSem, 2)
                    Next
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the smallest non-zero value of slots 0 to 6, or 0 if all are zero; e.g. 0, 5, 3, 0,
    ''' 8 gives 5 and then 3.
    ''' </summary>
    Private Function GetMin(ByVal aTable As Double()) As Double
        Dim day As Integer
        Dim minSem As Double

        minSem = 0
        For day = 0 To 6
            If minSem = 0 Then
                minSem = aTable(day)
            ElseIf aTable(day) <> 0 Then
                minSem = Min(minSem, aTable(day))
            End If
        Next
        Return minSem
    End Function

    ''' <summary>
    ''' Copies a reference row (1 for year, 2 for month) into row 3.
    ''' </summary>
    Private Sub ReportRef(ByVal rowNum As Integer)
        Dim day As Integer
        For day = 1 To 7
            fgRepart.Item(3, day) = fgRepart.Item(rowNum, day)
        Next
    End Sub


    ''' <summary>
    ''' Validates the chosen input, distributes objectives, then closes with OK; a failed check
    ''' returns before DialogResult is set, so the dialog stays open.
    ''' </summary>
    Private Sub CalculObj()
        Dim idMag As Integer
        Dim iColMag As Integer
        Dim iColMois As Integer

        If rbMontant.Checked Then
            tbMontant.ValidateText()
            If tbMontant.Value Is DBNull.Value OrElse CDbl(tbMontant.Value) <= 0 Then
                SyvozaMessage.Show("Vous devez entrer un montant mensuel à répartir !", _
                                   "Calcul des objectifs", _
                                   SyvozaMessageBoxButtons.Ok, _
                                   System.Windows.Forms.MessageBoxIcon.Hand)
                Exit Sub
            End If
        Else
            tbPourcent.ValidateText()
            If tbPourcent.Value Is DBNull.Value Then
                SyvozaMessage.Show("Vous devez entrer un pourcentage d'évolution de l'objectif à répartir par rapport au même mois de l'année de référence", _
                                   "Calcul des objectifs", _
                                   SyvozaMessageBoxButtons.Ok, _
                                   System.Windows.Forms.MessageBoxIcon.Hand)
                Exit Sub
            End If
        End If

        ' Day-by-day mode always uses the percentage, which the checkbox handler forces.
        If chkRepartJourMois.Checked Then ' l'opérateur a decidé de repartir selon les mois
            Dim idxAnnee As Integer
            If rbN2.Checked Then
                idxAnnee = 0
            Else
                idxAnnee = 1
            End If
            For iColMois = 0 To monthList.Count - 1
                For iColMag = 0 To magKList.Count - 1
                    idMag = CInt(magKList.KeyAt(iColMag))

                    ' Target is the reference-year turnover times (1 + percentage); e.g. 10000
                    ' with 0.1 gives 11000.
                    RepartObjJourMois(monthList(iColMois), idMag, CV.CMoney(CDbl(CAData.GetValue(iColMag, iColMois, idxAnnee)) * (CDbl(tbPourcent.Value) + 1)))
                Next
            Next
        ElseIf rbMontant.Checked Then
            idMag = CInt(magKList.KeyAt(0))
            RepartObjMois(monthList(0), idMag, CDbl(tbMontant.Value))
        Else
            Dim idxAnnee As Integer
            If rbN2.Checked Then
                idxAnnee = 0
            Else
                idxAnnee = 1
            End If
            For iColMois = 0 To monthList.Count - 1
                For iColMag = 0 To magKList.Count - 1
                    idMag = CInt(magKList.KeyAt(iColMag))

                    RepartObjMois(monthList(iColMois), idMag, CV.CMoney(CDbl(CAData.GetValue(iColMag, iColMois, idxAnnee)) * (CDbl(tbPourcent.Value) + 1)))
                Next
            Next
        End If


        ' Setting DialogResult closes the modal form.
        DialogResult = DialogResult.OK
    End Sub


    ''' <summary>
    ''' Splits montant over the days of the month in proportion to each day's weekday coefficient,
    ''' from the store's own coefficients when KeepMagCoef is true, otherwise from grid row 3.
    ''' </summary>
    Private Sub RepartObjMois(ByVal month As Integer, _
                              ByVal idMag As Integer, _
                              ByVal montant As Double)
        Dim message As String
        Dim row As Row
        Dim numJour As Integer
        Dim numJourSemaine As Integer
        Dim totalSem, objJour As Double
        Dim nbJours As Integer

        Dim ObjTotalSaisie As Double
        Dim annee As Integer
        annee = year - 1

        row = fgRepart.Rows(3)

        totalSem = 0
        ObjTotalSaisie = 0


        nbJours = DateTime.DaysInMonth(year, month)
        ' Zero turnover asks the user through frmEnterObj; with per-store coefficients those are
        ' passed for editing too.
        If montant = 0 Then ' le C.A. Du mois à répartir est nul.
            message = String.Format("Le C.A. pour le mois de {0} {1} est de 0 € !" & ControlChars.NewLine, _
                                    MonthName(month), annee)
            If KeepMagCoef() Then
                message &= String.Format("Entrez l'objectif et la répartition du magasin {0} pour le mois de {1} {2}", _
                                         CStr(magKList.ValueForKey(idMag)), _
                                         MonthName(month), year)

                ' Cancel skips this store and month, and no objective is written.
                If frmEnterObj.ShowDialog(message, CType(CoefData(idMag), Double()), montant) = DialogResult.Cancel Then
                    Exit Sub
                End If
            Else
                message &= String.Format("Entrez l'objectif du magasin {0} pour le mois de {1} {2}", _
                                         CStr(magKList.ValueForKey(idMag)), _
                                         MonthName(month), year)

                If frmEnterObj.ShowDialog(message, Nothing, montant) = DialogResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If

        ' Weekday minus 1 gives 0 to 6 starting on Sunday; totalSem sums the coefficient of every
        ' day in the month and is the divisor for each day's share.
        For numJour = 1 To nbJours
            numJourSemaine = Weekday(New DateTime(year, month, numJour)) - 1
            If KeepMagCoef() Then
                totalSem += CType(CoefData(idMag), Double())(numJourSemaine)
            Else
                totalSem += CDbl(row.Item(numJourSemaine + 1))
            End If
        Next


        ' Parameters are created once with placeholder values and only their values change for
        ' each day.
        Using procExec As New cProcExec("ChangeObjectif")
            With procExec
                .AddParam("idMag", idMag)
                .AddParam("date", Now)
                .AddParam("obj", 0D)

                For numJour = 1 To nbJours
                    numJourSemaine = Weekday(New DateTime(year, month, numJour)) - 1
                    ' The last day takes what the earlier days leave, so the days add up exactly
                    ' to montant; e.g. 1000 over three days at 333.33 leaves 333.34.
                    If numJour = nbJours Then
                        objJour = montant - ObjTotalSaisie
                    Else
                        If KeepMagCoef() Then
                            objJour = CV.CMoney(CType(CoefData(idMag), Double())(numJourSemaine) / totalSem * montant)
                        Else
                            objJour = CV.CMoney(CDbl(row.Item(numJourSemaine + 1)) / totalSem * montant)
                        End If
                        ObjTotalSaisie += objJour
                    End If


                    .ChangeParamValue("date", New DateTime(year, month, numJour))
                    .ChangeParamValue("obj", objJour)
                    .Exec()
                Next
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Writes each day of the target month from the matching weekday of the reference year through
    ''' ChangeObjectifParJour, with 1 + percentage as the factor; a zero montant only shows a
    ''' message.
    ''' </summary>
    Private Sub RepartObjJourMois(ByVal month As Integer, _
                                  ByVal idMag As Integer, _
                                  ByVal montant As Double)
        Dim message As String

        Dim annee As Integer
        annee = year - 1

        If montant = 0 Then ' le C.A. Du mois à répartir est nul.
            message = String.Format("Le C.A. pour le mois de {0} {1} est de 0 € !" & ControlChars.NewLine, _
                                    MonthName(month), annee)
            SyvozaMessage.Show(message, "La répartition demandée ne peut être effectuée", "Saisie des objectifs")
            Exit Sub
        End If

        Dim dtMonth As New System.DateTime(year, month, 1)
        Dim dtEndMonth As DateTime = cTools.LastDayOfMonth(dtMonth) ' les boucles sont calculée à partir du nombre de jour dans le mois de la date de référence
        Dim dtPrevious As DateTime

        ' Start three days before the reference month, then move forward to the target month's
        ' first weekday; e.g. a Wednesday reference start goes back to Sunday and moves to Monday
        ' for a Monday target, so the aligned day is always within three days of the reference
        ' month's start.
        dtPrevious = New DateTime(year - If(rbN2.Checked, 2, 1), month, 1)
        dtPrevious = dtPrevious.AddDays(-3) ' assurer une semaine de chevauchement pour ne pas perdre de jour de référence
        Do While dtPrevious.DayOfWeek <> dtMonth.DayOfWeek ' aligner sur le jour des semaines de la date de référence
            dtPrevious = dtPrevious.AddDays(1)
        Loop

        Using procExec = New cProcExec("ChangeObjectifParJour")
            procExec.AddParam("idMag", idMag)
            procExec.AddParam("coef", CDbl(tbPourcent.Value) + 1)
            procExec.AddParam("dateRef", Now)
            procExec.AddParam("date", Now)
            procExec.AddParam("montant", 0D, ParameterDirection.InputOutput)

            ' Both dates advance together, so each target day is paired with a reference day on
            ' the same weekday.
            Do While dtMonth <= dtEndMonth
                procExec.ChangeParamValue("dateRef", dtPrevious)
                procExec.ChangeParamValue("date", dtMonth)
                procExec.Exec()

                dtPrevious = dtPrevious.AddDays(1)
                dtMonth = dtMonth.AddDays(1)
            Loop
        End Using
    End Sub


    ''' <summary>
    ''' The checkbox is only shown on the multi-store path, which is also the only one that builds
    ''' CoefData.
    ''' </summary>
    Private Function KeepMagCoef() As Boolean
        Return chkKeepCoef.Visible AndAlso chkKeepCoef.Checked
    End Function

    ''' <summary>
    ''' Saves grid row 3 as Jour1 to Jour7, together with the percentage and the checkbox.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        Dim row As Row
        Dim day As Integer

        MyBase.SaveDialogOptions()

        row = fgRepart.Rows(3)
        For day = 1 To 7
            gDialogOptMgr.SetOption(Me, "Jour" & day, CStr(row.Item(day)))
        Next

        gDialogOptMgr.SetOption(Me, "Pourcent", CStr(tbPourcent.Value))
        gDialogOptMgr.SetOption(Me, chkKeepCoef)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        Dim row As Row
        Dim day As Integer

        MyBase.LoadDialogOptions()

        row = fgRepart.Rows(3)
        For day = 1 To 7
            row.Item(day) = CDbl(gDialogOptMgr.GetOption(Me, "Jour" & day, "1"))
        Next
        ' The default "0,1" goes through CDbl, so its value depends on the current culture's
        ' decimal separator.
        Me.tbPourcent.Value = CDbl(gDialogOptMgr.GetOption(Me, "Pourcent", "0,1"))

        gDialogOptMgr.GetOption(Me, chkKeepCoef, False)
    End Sub

    ''' <summary>
    ''' Both radio buttons refresh the enabled state of their input boxes.
    ''' </summary>
    Private Sub rbMontant_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMontant.CheckedChanged
        ChangeRefSelection()
    End Sub

    Private Sub rbPourcent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPourcent.CheckedChanged
        ChangeRefSelection()
    End Sub

    ''' <summary>
    ''' Copy buttons load row 3 from the yearly or monthly reference.
    ''' </summary>
    Private Sub btReportYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReportYear.Click
        ReportRef(1)
    End Sub

    Private Sub btReportMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReportMonth.Click
        ReportRef(2)
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        CalculObj()
    End Sub

    ''' <summary>
    ''' With per-store coefficients the shared grid is not used, so its panel is hidden.
    ''' </summary>
    Private Sub chkKeepCoef_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepCoef.CheckedChanged
        pnlCoefTable.Visible = Not KeepMagCoef()
    End Sub

    ''' <summary>
    ''' Day-by-day mode ignores the weekday grid and needs a percentage; unchecking only shows the
    ''' amount again when there is one store and one month.
    ''' </summary>
    Private Sub chkRepartJourMois_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepartJourMois.CheckedChanged
        gbRepart.Enabled = Not chkRepartJourMois.Checked
        If chkRepartJourMois.Checked Then
            rbPourcent.Checked = True
            rbMontant.Visible = False
            tbMontant.Visible = False
        Else
            If magKList.Count = 1 AndAlso monthList.Count = 1 Then
                rbMontant.Visible = True
                tbMontant.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 does the same as the OK button.
    ''' </summary>
    Private Sub frmCalculObj_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F8 Then
            CalculObj()
        End If
    End Sub
End Class
