' Lets the user pick a reporting period as a whole year, a single month or a custom date range,
' each with its own picker chosen by a radio button. Each radio handler records the chosen kind in
' typePeriode, enables only the matching picker and raises FilterChanged. SetPeriode selects a
' kind and its dates from code while settingPeriode suppresses that event. SavePeriode must be
' called to turn the current selection into dateDeb, dateFin and the label valuePeriode, and to
' store the range.
Imports Syvoza.slTools

Public Class ucSelectPeriode
    Public Event FilterChanged()
    ''' <summary>
    ''' Kind of period in effect; it starts as whole years and is then updated only by the radio
    ''' handlers.
    ''' </summary>
    Public typePeriode As slCommun.defs.TypePeriodeEnum = slCommun.defs.TypePeriodeEnum.ANNEES
    Public valuePeriode As String = ""

    Public dateDeb As Date
    Public dateFin As Date
    ''' <summary>
    ''' True only while SetPeriode runs, so the radio handlers skip FilterChanged for programmatic
    ''' changes.
    ''' </summary>
    Private settingPeriode As Boolean = False

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.dtpMois1.Value = Now
    End Sub
    ''' <summary>
    ''' For the year and month kinds only dateD is used to position the picker and dateF is ignored.
    ''' If the radio is already checked, its handler does not run again.
    ''' </summary>
    Public Sub SetPeriode(ByVal typePer As slCommun.defs.TypePeriodeEnum, ByVal dateD As Date, ByVal dateF As Date)
        ' pendant le setting on n'autorise pas firerFilterChanged
        settingPeriode = True
        Select Case typePer
            Case slCommun.defs.TypePeriodeEnum.PERSO
                rbPeriode.Checked = True
                Me.ucDateSel.StartDate(dateD)
                Me.ucDateSel.EndDate(dateF)
            Case slCommun.defs.TypePeriodeEnum.ANNEES
                rbAnnee.Checked = True
                Me.dtpAnnee.Value = dateD
            Case slCommun.defs.TypePeriodeEnum.MOIS
                rbMois.Checked = True
                dtpMois1.Value = dateD
        End Select
        ' Cleared afterwards so that later clicks by the user raise FilterChanged again.
        settingPeriode = False
    End Sub

    Public Sub ChangePeriodToFullMonths()
        Dim dateTmp As Date = Me.ucDateSel.StartDate
        ' Rebuilds the start as day 1 of its own month; for example, day 17 of month 3 becomes day
        ' 1 of month 3 of the same year.
        dateTmp = CDate("01/" & dateTmp.Month & "/" & dateTmp.Year)
        Me.ucDateSel.StartDate(dateTmp)
        ' The end is pushed forward to the last day of its month, so the range covers whole
        ' months.
        Me.ucDateSel.EndDate(cTools.LastDayOfMonth(Me.ucDateSel.EndDate))
    End Sub
    Public Sub ChangePeriodToFullYears()
        Me.ucDateSel.StartDate(CDate("01/01/" & Me.ucDateSel.StartDate.Year))
        Me.ucDateSel.EndDate(CDate("31/12/" & Me.ucDateSel.EndDate.Year))
    End Sub
    Private Sub rbAnnee_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAnnee.CheckedChanged
        If Me.rbAnnee.Checked Then
            Me.typePeriode = slCommun.defs.TypePeriodeEnum.ANNEES
            Me.dtpAnnee.Enabled = True
            dtpMois1.Enabled = False
            Me.ucDateSel.Enabled = False
            If Me.settingPeriode = False Then
                RaiseEvent FilterChanged()
            End If
        End If
    End Sub
    Private Sub rbMois_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMois.CheckedChanged
        If Me.rbMois.Checked Then
            Me.typePeriode = slCommun.defs.TypePeriodeEnum.MOIS
            Me.dtpAnnee.Enabled = False
            dtpMois1.Enabled = True
            Me.ucDateSel.Enabled = False
            If Me.settingPeriode = False Then
                RaiseEvent FilterChanged()
            End If
        End If
    End Sub
    Private Sub rbPeriode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPeriode.CheckedChanged
        If Me.rbPeriode.Checked Then
            Me.typePeriode = slCommun.defs.TypePeriodeEnum.PERSO
            Me.dtpAnnee.Enabled = False
            dtpMois1.Enabled = False
            Me.ucDateSel.Enabled = True
            If Me.settingPeriode = False Then
                RaiseEvent FilterChanged()
            End If
        End If
    End Sub
    Public Sub SavePeriode()
        Select Case typePeriode
            Case slCommun.defs.TypePeriodeEnum.MOIS
                ' The month picker's date is widened to that month's first and last days before
                ' storing.
                valuePeriode = CDate(dtpMois1.Value).ToString("MMMM yyyy")
                dateDeb = cTools.FirstDayOfMonth(CDate(dtpMois1.Value))
                dateFin = cTools.LastDayOfMonth(CDate(dtpMois1.Value))
                slCommun.Utils.StoreDateRange(dateDeb, dateFin)
            Case slCommun.defs.TypePeriodeEnum.ANNEES
                ' The year number is converted implicitly to text and becomes the label.
                valuePeriode = dtpAnnee.Value.Year
                dateDeb = cTools.FirstDayOfYear(dtpAnnee.Value.Year)
                dateFin = cTools.LastDayOfYear(dtpAnnee.Value.Year)
                slCommun.Utils.StoreDateRange(dateDeb, dateFin)
            Case slCommun.defs.TypePeriodeEnum.PERSO
                valuePeriode = "du " + ucDateSel.StartDateStr + " au " + ucDateSel.EndDateStr
                dateDeb = ucDateSel.StartDate
                dateFin = ucDateSel.EndDate
                ' The custom range is stored through the date selector itself rather than through
                ' StoreDateRange.
                ucDateSel.Store()
            Case Else
                ' Reached only for an enum value other than the three handled kinds.
                Throw New cTools.SyvozaException("Type de période incorrecte: " & CInt(typePeriode))
        End Select
    End Sub
End Class
