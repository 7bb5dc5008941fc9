''' <summary>
''' Dialogue de base de tous les écrans : icône, page d'aide, droit exigé (vérifié avant
''' l'ouverture), options enregistrées (position de la fenêtre, options propres à chaque écran
''' par LoadDialogOptions/SaveDialogOptions), info-bulles tTip.
''' </summary>
Public Class frmBaseDlg
    Inherits Form

    Private components As New System.ComponentModel.Container

    ''' <summary>Info-bulles des contrôles de l'écran.</summary>
    Protected Friend WithEvents tTip As New ToolTip(components)

#Region "Propriétés"
    ''' <summary>Droit que l'utilisateur doit avoir pour ouvrir l'écran (Aucun : tout utilisateur).</summary>
    Public Property RequiredAccess As UserAccess

    ''' <summary>Page d'aide de l'écran.</summary>
    Public Property HelpIndex As HelpPage

    ''' <summary>La fenêtre rouvre où l'utilisateur l'a laissée.</summary>
    Public Property KeepDialogPosition As Boolean = True

    ''' <summary>Style des contrôles ComponentOne de l'écran.</summary>
    Public Property VisualStyleHolder As C1.Win.C1Ribbon.VisualStyle

    ''' <summary>Couleur de fond de l'écran.</summary>
    Public Property BackgroundColor As Color
        Get
            Return BackColor
        End Get
        Set(ByVal value As Color)
            BackColor = value
        End Set
    End Property
#End Region

    ''' <summary>Les touches passent d'abord par l'écran (raccourcis F2, F5, F8... de ses boutons).</summary>
    Public Sub New()
        KeyPreview = True
    End Sub

    Public Sub SetIcon(ByVal img As Image)
        Using bmp As New Bitmap(img, 32, 32)
            Icon = Icon.FromHandle(bmp.GetHicon())
        End Using
    End Sub

#Region "Ouverture"
    ''' <summary>Vrai si l'utilisateur a le droit exigé ; sinon le lui dit.</summary>
    Private Function AccesAutorise() As Boolean
        If RequiredAccess = UserAccess.Aucun Then Return True
        Dim ligne = Lire("SELECT droits FROM dbo.users WHERE id = @p0", CInt(gDBConfigMgr.userId))
        If ligne IsNot Nothing AndAlso (CInt(ligne(0)) And RequiredAccess) = RequiredAccess Then Return True
        SyvozaMessage.Show("Vous n'avez pas le droit d'ouvrir cet écran.", Text, , MessageBoxIcon.Warning)
        Return False
    End Function

    ''' <summary>Ouvre l'écran si l'utilisateur en a le droit ; sinon rend Cancel sans l'ouvrir.</summary>
    Public Overloads Function ShowDialog() As DialogResult
        If Not AccesAutorise() Then Return DialogResult.Cancel
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        If Not AccesAutorise() Then Return DialogResult.Cancel
        Return MyBase.ShowDialog(owner)
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        LoadDialogOptions()
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        SaveDialogOptions()
        MyBase.OnFormClosed(e)
    End Sub
#End Region

#Region "Options du dialogue"
    ''' <summary>Relit les options de l'écran (appelé à son chargement).</summary>
    Protected Overridable Sub LoadDialogOptions()
        LoadDialogOptions(Me)
    End Sub

    ''' <summary>Enregistre les options de l'écran (appelé à sa fermeture).</summary>
    Protected Overridable Sub SaveDialogOptions()
        SaveDialogOptions(Me)
    End Sub

    ''' <summary>Remet la fenêtre frm où elle était (KeepDialogPosition).</summary>
    Protected Overridable Sub LoadDialogOptions(ByVal frm As Form)
        If Not KeepDialogPosition Then Return
        Dim v = CStr(gDialogOptMgr.GetOption(frm, "Position", "")).Split(";"c)
        If v.Length <> 4 Then Return
        Dim r As New Rectangle(CInt(v(0)), CInt(v(1)), CInt(v(2)), CInt(v(3)))
        If Not SystemInformation.VirtualScreen.IntersectsWith(r) Then Return
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = r.Location
        If frm.FormBorderStyle = FormBorderStyle.Sizable OrElse frm.FormBorderStyle = FormBorderStyle.SizableToolWindow Then frm.Size = r.Size
    End Sub

    ''' <summary>Enregistre la position et la taille de la fenêtre frm (KeepDialogPosition).</summary>
    Protected Overridable Sub SaveDialogOptions(ByVal frm As Form)
        If Not KeepDialogPosition Then Return
        Dim r As Rectangle = If(frm.WindowState = FormWindowState.Normal, frm.Bounds, frm.RestoreBounds)
        gDialogOptMgr.SetOption(frm, "Position", String.Join(";", r.X, r.Y, r.Width, r.Height))
    End Sub
#End Region

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
