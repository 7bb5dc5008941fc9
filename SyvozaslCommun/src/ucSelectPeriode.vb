''' <summary>
''' Choix d'une période : une année, une semaine (du lundi au dimanche) ou une plage libre.
''' SavePeriode calcule dateDeb, dateFin et valuePeriode et enregistre la plage de l'utilisateur.
''' </summary>
Public Class ucSelectPeriode
    Inherits UserControl

    ''' <summary>Le type de période a changé (pas pendant SetPeriode).</summary>
    Public Event FilterChanged()

    ''' <summary>
    ''' typePeriode follows the checked radio button; dateDeb, dateFin and valuePeriode stay stale
    ''' until SavePeriode computes them.
    ''' </summary>
    Public Property typePeriode As TypePeriodeEnum = TypePeriodeEnum.Annee
    Public Property valuePeriode As String = ""
    Public Property dateDeb As Date
    Public Property dateFin As Date

    Private ReadOnly rbAnnee As New RadioButton With {.Text = "Année", .Location = New Point(0, 0), .AutoSize = True, .Checked = True}
    Private ReadOnly rbSemaine As New RadioButton With {.Text = "Semaine du", .Location = New Point(0, 24), .AutoSize = True}
    Private ReadOnly rbLibre As New RadioButton With {.Text = "Période", .Location = New Point(0, 48), .AutoSize = True}
    Private ReadOnly dtpAnnee As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy", .ShowUpDown = True, .Location = New Point(110, 0), .Width = 80}
    ''' <summary>
    ''' Only the picker of the checked type is enabled; these two start disabled because Année
    ''' starts checked.
    ''' </summary>
    Private ReadOnly dtpSemaine As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Location = New Point(110, 24), .Width = 95, .Enabled = False}
    Private ReadOnly ucDateSel As New ucDateRange With {.Location = New Point(110, 30), .Enabled = False}
    Private _setting As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Size = New Size(355, 75)
        Controls.AddRange(New Control() {rbAnnee, rbSemaine, rbLibre, dtpAnnee, dtpSemaine, ucDateSel})
        For Each rb In {rbAnnee, rbSemaine, rbLibre}
            AddHandler rb.CheckedChanged, AddressOf TypeChanged
        Next
    End Sub

    Private Sub TypeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' CheckedChanged fires for the button being unchecked and for the one being checked;
        ' returning on the unchecked one handles each switch once.
        If Not CType(sender, RadioButton).Checked Then Return
        typePeriode = If(rbAnnee.Checked, TypePeriodeEnum.Annee, If(rbSemaine.Checked, TypePeriodeEnum.Semaine, TypePeriodeEnum.Libre))
        dtpAnnee.Enabled = rbAnnee.Checked
        dtpSemaine.Enabled = rbSemaine.Checked
        ucDateSel.Enabled = rbLibre.Checked
        ' While SetPeriode is running, _setting suppresses the event so a programmatic change does
        ' not look like a user change.
        If Not _setting Then RaiseEvent FilterChanged()
    End Sub

    ''' <summary>Fixe la période : l'année ou la semaine de dateD, ou la plage dateD - dateF.</summary>
    Public Sub SetPeriode(ByVal typePer As TypePeriodeEnum, ByVal dateD As Date, ByVal dateF As Date)
        _setting = True
        Select Case typePer
            Case TypePeriodeEnum.Annee
                ' For a year or a week only dateD is used and dateF is ignored; the value is set
                ' before the button is checked so TypeChanged sees the final state.
                dtpAnnee.Value = dateD
                rbAnnee.Checked = True
            Case TypePeriodeEnum.Semaine
                dtpSemaine.Value = dateD
                rbSemaine.Checked = True
            Case TypePeriodeEnum.Libre
                ucDateSel.InitValues(dateD, dateF)
                rbLibre.Checked = True
        End Select
        _setting = False
    End Sub

    ''' <summary>Étend la plage libre aux mois entiers.</summary>
    Public Sub ChangePeriodToFullMonths()
        ' Only the free range controls change; the type stays the same and dateDeb and dateFin
        ' wait for SavePeriode.
        ucDateSel.InitValues(cTools.FirstDayOfMonth(ucDateSel.StartDate), cTools.LastDayOfMonth(ucDateSel.EndDate))
    End Sub

    ''' <summary>Étend la plage libre aux années entières.</summary>
    Public Sub ChangePeriodToFullYears()
        ucDateSel.InitValues(cTools.FirstDayOfYear(ucDateSel.StartDate.Year), cTools.LastDayOfYear(ucDateSel.EndDate.Year))
    End Sub

    ''' <summary>Calcule dateDeb, dateFin, valuePeriode et enregistre la plage de l'utilisateur.</summary>
    Public Sub SavePeriode()
        Select Case typePeriode
            Case TypePeriodeEnum.Annee
                dateDeb = cTools.FirstDayOfYear(dtpAnnee.Value.Year)
                dateFin = cTools.LastDayOfYear(dtpAnnee.Value.Year)
                valuePeriode = CStr(dtpAnnee.Value.Year)
            Case TypePeriodeEnum.Semaine
                Dim d As Date = dtpSemaine.Value.Date
                ' (DayOfWeek + 6) Mod 7 counts the days since Monday, with Sunday = 0 giving 6 and
                ' Monday = 1 giving 0; a Wednesday (3) goes back 2 days, and dateFin is the Sunday
                ' 6 days later.
                dateDeb = d.AddDays(-((d.DayOfWeek + 6) Mod 7))
                dateFin = dateDeb.AddDays(6)
                valuePeriode = "semaine du " & dateDeb.ToString("dd/MM/yyyy") & " au " & dateFin.ToString("dd/MM/yyyy")
            ' Case Else takes Libre and any other value, reading the range of ucDateSel.
            Case Else
                dateDeb = ucDateSel.StartDate
                dateFin = ucDateSel.EndDate
                valuePeriode = "du " & ucDateSel.StartDateStr & " au " & ucDateSel.EndDateStr
        End Select
        ' The computed range is saved as the connected user's date range, so it must be called
        ' before whatever reads that range.
        Utils.StoreDateRange(dateDeb, dateFin)
    End Sub

End Class
