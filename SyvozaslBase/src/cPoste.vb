''' <summary>
''' Poste de travail du programme (paramètre PosteId) : son magasin et ses options, lus dans
''' dbo.poste à la première demande.
''' </summary>
Public Class cPoste

    Private _ligne As Object()

    Public ReadOnly Property PosteId As String
        Get
            Return My.Settings.PosteId
        End Get
    End Property

    Private Function Valeur(ByVal i As Integer) As Object
        If _ligne Is Nothing Then
            _ligne = Lire("SELECT idMag, isCentral, dispPrintPrev, printImages, showEAN, loadSimpleProductFilter FROM dbo.poste WHERE id = @p0", CInt(PosteId))
            If _ligne Is Nothing Then Throw New InvalidOperationException("Poste de travail inconnu : " & PosteId)
        End If
        Return _ligne(i)
    End Function

    ''' <summary>Magasin du poste (0 s'il n'en a pas).</summary>
    Public ReadOnly Property IdMag As Integer
        Get
            Return CInt(Valeur(0))
        End Get
    End Property

    ''' <summary>Poste du siège : il voit tous les magasins.</summary>
    Public ReadOnly Property IsCentral As Boolean
        Get
            Return CBool(Valeur(1))
        End Get
    End Property

    ''' <summary>Les impressions passent par l'aperçu avant impression.</summary>
    Public ReadOnly Property DispPrintPrev As Boolean
        Get
            Return CBool(Valeur(2))
        End Get
    End Property

    ''' <summary>Les impressions de statistiques montrent les images des modèles.</summary>
    Public ReadOnly Property PrintImages As Boolean
        Get
            Return CBool(Valeur(3))
        End Get
    End Property

    ''' <summary>Les grilles montrent le code EAN des articles.</summary>
    Public ReadOnly Property ShowEAN As Boolean
        Get
            Return CBool(Valeur(4))
        End Get
    End Property

    ''' <summary>Les écrans prennent le filtre produit simplifié.</summary>
    Public ReadOnly Property LoadSimpleProductFilter As Boolean
        Get
            Return CBool(Valeur(5))
        End Get
    End Property

End Class
