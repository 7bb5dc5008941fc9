''' <summary>
''' Plage de dates (du ... au ...) avec son titre. Store l'enregistre comme plage de dates de
''' l'utilisateur connecté, que les vues et procédures lisent ensuite.
''' StartDate et EndDate se lisent StartDate() et se changent StartDate(valeur).
''' </summary>
Public Class ucDateRange
    Inherits UserControl

    Private ReadOnly lblTitle As New Label With {.AutoSize = True, .Location = New Point(0, 2)}
    Private ReadOnly dtpDebut As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 95}
    Private ReadOnly lblAu As New Label With {.AutoSize = True, .Text = "au"}
    Private ReadOnly dtpFin As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 95}

    ''' <summary>Une des deux dates a changé.</summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Size = New Size(240, 42)
        dtpDebut.Location = New Point(0, 18)
        lblAu.Location = New Point(100, 22)
        dtpFin.Location = New Point(122, 18)
        Controls.AddRange(New Control() {lblTitle, dtpDebut, lblAu, dtpFin})
        InitValues(cTools.FirstDayOfMonth(Today), Today)
        AddHandler dtpDebut.ValueChanged, AddressOf DateChanged
        AddHandler dtpFin.ValueChanged, AddressOf DateChanged
    End Sub

    ''' <summary>Les deux dates côte à côte si la largeur le permet, sinon l'une sous l'autre (124 x 60 des écrans).</summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        If Width >= 217 Then
            lblTitle.Top = 2 : dtpDebut.Location = New Point(0, 18) : lblAu.Location = New Point(100, 22) : dtpFin.Location = New Point(122, 18)
        Else
            lblTitle.Top = 0 : dtpDebut.Location = New Point(22, 16) : lblAu.Location = New Point(0, 41) : dtpFin.Location = New Point(22, 38)
        End If
    End Sub

    Private Sub DateChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ValueChanged(Me, e)
    End Sub

#Region "Dates"
    Public Sub InitValues(ByVal dateDebut As Date, ByVal dateFin As Date)
        StartDate(dateDebut)
        EndDate(dateFin)
    End Sub

    Public Function StartDate() As Date
        Return dtpDebut.Value.Date
    End Function

    Public Sub StartDate(ByVal value As Date)
        dtpDebut.Value = value.Date
    End Sub

    Public Function EndDate() As Date
        Return dtpFin.Value.Date
    End Function

    Public Sub EndDate(ByVal value As Date)
        dtpFin.Value = value.Date
    End Sub

    ''' <summary>Date de début au format jj/mm/aaaa.</summary>
    Public ReadOnly Property StartDateStr As String
        Get
            Return StartDate.ToString("dd/MM/yyyy")
        End Get
    End Property

    Public ReadOnly Property EndDateStr As String
        Get
            Return EndDate.ToString("dd/MM/yyyy")
        End Get
    End Property

    ''' <summary>Nombre de semaines entières de la plage (bornes comprises).</summary>
    Public ReadOnly Property NbrSem As Integer
        Get
            Return Math.Max(0, (EndDate - StartDate).Days + 1) \ 7
        End Get
    End Property

    ''' <summary>Enregistre la plage comme plage de dates de l'utilisateur connecté.</summary>
    Public Sub Store()
        Utils.StoreDateRange(StartDate, EndDate)
    End Sub
#End Region

#Region "Apparence"
    Public Property TitleText As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    Public Property TitleBold As Boolean
        Get
            Return lblTitle.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            lblTitle.Font = New Font(Font, If(value, FontStyle.Bold, FontStyle.Regular))
        End Set
    End Property

    ''' <summary>Les dates ne se changent pas.</summary>
    Public Property IsReadOnly As Boolean
        Get
            Return Not dtpDebut.Enabled
        End Get
        Set(ByVal value As Boolean)
            dtpDebut.Enabled = Not value
            dtpFin.Enabled = Not value
        End Set
    End Property

    ''' <summary>La plage est valable (les écrans qui contrôlent les dates le disent).</summary>
    Public Property IsValid As Boolean = True
#End Region

End Class
