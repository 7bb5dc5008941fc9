''' <summary>
''' Fenêtre d'avancement d'un traitement long : image, texte, barre de progression et bouton
''' Annuler qui déclenche CancelPressed. Sert aussi de suivi (IProgressCallback) aux impressions.
''' </summary>
Public Class frmStatus
    Inherits Form
    Implements IProgressCallback

    Public Enum StatusImageEnum
        Logo
        Printing
    End Enum

    Public Event CancelPressed(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The progress bar and the Cancel button start hidden; ShowProgress, AllowCancel or Begin make
    ''' them visible.
    ''' </summary>
    Private ReadOnly picImage As New PictureBox With {.Size = New Size(32, 32), .Location = New Point(12, 12), .SizeMode = PictureBoxSizeMode.Zoom}
    Private ReadOnly lblText As New Label With {.Location = New Point(56, 12), .Size = New Size(300, 32)}
    Private ReadOnly pbProgress As New ProgressBar With {.Location = New Point(12, 52), .Size = New Size(344, 20), .Visible = False}
    Private WithEvents btCancel As New Button With {.Text = "Annuler", .Location = New Point(281, 80), .Visible = False}
    ''' <summary>
    ''' Set by the Cancel button and cleared by every Show(text), including the one that Begin
    ''' makes, then read back through IsAborting.
    ''' </summary>
    Private _aborting As Boolean

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(368, 112)
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        Text = Application.ProductName
        Controls.AddRange(New Control() {picImage, lblText, pbProgress, btCancel})
        ' DisplayImage is write-only, so callers cannot read back which icon is shown.
        DisplayImage = StatusImageEnum.Logo
    End Sub

#Region "Propriétés"
    Public Property AllowCancel As Boolean
        Get
            Return btCancel.Visible
        End Get
        Set(ByVal value As Boolean)
            btCancel.Visible = value
        End Set
    End Property

    ''' <summary>Faux : l'utilisateur ne peut pas fermer la fenêtre.</summary>
    Public Property AllowClose As Boolean
        Get
            Return ControlBox
        End Get
        Set(ByVal value As Boolean)
            ControlBox = value
        End Set
    End Property

    Public WriteOnly Property DisplayImage As StatusImageEnum
        Set(ByVal value As StatusImageEnum)
            ' Printing shows the Information system icon and any other value shows the Application
            ' icon, as a new bitmap on each set.
            picImage.Image = If(value = StatusImageEnum.Printing, SystemIcons.Information, SystemIcons.Application).ToBitmap()
        End Set
    End Property

    Public Property ShowProgress As Boolean
        Get
            Return pbProgress.Visible
        End Get
        Set(ByVal value As Boolean)
            pbProgress.Visible = value
        End Set
    End Property

    ''' <summary>Avancement en pourcentage (0 à 100).</summary>
    Public WriteOnly Property Progress As Double
        Set(ByVal value As Double)
            ' Each set puts the range back to 0..100 and replaces any range given to Begin. The
            ' value is clamped, then rounded by CInt to the nearest even number on a tie: 120.7
            ' gives 100 and 42.5 gives 42.
            pbProgress.Minimum = 0
            pbProgress.Maximum = 100
            pbProgress.Value = CInt(Math.Max(0, Math.Min(100, value)))
            pbProgress.Update()
        End Set
    End Property
#End Region

    ''' <summary>Affiche la fenêtre (non modale) avec le texte donné.</summary>
    Public Overloads Sub Show(ByVal text As String)
        lblText.Text = text
        ' A new job starts uncancelled even if Cancel was pressed during the previous one.
        _aborting = False
        Show()
        ' The caller may keep the UI thread busy with its own work, so the form is painted now.
        Refresh()
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancel.Click
        _aborting = True
        RaiseEvent CancelPressed(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Only closes by the user are refused when AllowClose is False; Close or Hide from code
        ' still go through.
        If Not AllowClose AndAlso e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        MyBase.OnFormClosing(e)
    End Sub

#Region "IProgressCallback"
    ' Le suivi peut venir d'un autre thread que celui de la fenêtre.
    Private Sub UI(ByVal action As Action)
        ' Invoke waits until the UI thread has run the action.
        If InvokeRequired Then Invoke(action) Else action()
    End Sub

    Public Sub Begin(ByVal minimum As Integer, ByVal maximum As Integer) Implements IProgressCallback.Begin
        UI(Sub()
               pbProgress.Minimum = minimum
               ' Keeps Maximum at or above Minimum: Begin(10, 5) gives the range 10..10.
               pbProgress.Maximum = Math.Max(minimum, maximum)
               pbProgress.Value = minimum
               ShowProgress = True
               ' Shows the form again with its current text, which also resets the abort flag.
               Show(lblText.Text)
           End Sub)
    End Sub

    Public Sub SetText(ByVal text As String) Implements IProgressCallback.SetText
        UI(Sub()
               lblText.Text = text
               lblText.Update()
           End Sub)
    End Sub

    Public Sub StepTo(ByVal value As Integer) Implements IProgressCallback.StepTo
        UI(Sub()
               ' Clamped to the range set by Begin: with 0..50, StepTo(60) gives 50.
               pbProgress.Value = Math.Max(pbProgress.Minimum, Math.Min(pbProgress.Maximum, value))
               pbProgress.Update()
               ' Lets a click on Cancel be handled during a long loop on the UI thread, so
               ' IsAborting can turn True between two steps.
               Application.DoEvents()
           End Sub)
    End Sub

    Public Sub [End]() Implements IProgressCallback.End
        ' The form is only hidden, so a later Begin can show it again.
        UI(AddressOf Hide)
    End Sub

    Public ReadOnly Property IsAborting As Boolean Implements IProgressCallback.IsAborting
        Get
            Return _aborting
        End Get
    End Property
#End Region

End Class
