''' <summary>Dimensions d'une grille CTL (couleur × taille × longueur × magasin).</summary>
Public Enum CTL
    COUL = 1
    TAIL = 2
    [LONG] = 3
    MAG = 4
End Enum

''' <summary>
''' Ce que porte chaque axe d'une grille CTL ; mêmes valeurs que CTL, car nbElemCTL reçoit les deux.
''' CTL_ARTICLE : une colonne par article du modèle (ses tailles).
''' </summary>
Public Enum CTLDataType
    CTL_NONE = 0
    CTL_COUL = 1
    CTL_TAIL = 2
    CTL_LONG = 3
    CTL_MAG = 4
    CTL_ARTICLE = 5
End Enum

''' <summary>Options d'impression d'une grille CTL.</summary>
Public Class CPrintOpt
    Public Property docTitle As String = ""
    ''' <summary>Orientation de la page, telle que ucOrientation la donne.</summary>
    Public Property orientation As Integer
    ''' <summary>Vrai : seule la longueur affichée est imprimée ; faux : chacune des longueurs.</summary>
    Public Property singleCTL As Boolean = True
    ''' <summary>Vrai : les lignes de détail (magasins...) sont imprimées dépliées.</summary>
    Public Property expandCTL As Boolean
End Class

''' <summary>Cellule d'une grille CTL : la quantité qu'elle affiche.</summary>
Public Class gridElem
    Public Property qtt As Decimal
    Public Property hasQtt As Boolean
End Class

''' <summary>Liste ordonnée (id, libellé) d'un axe de la grille : magasins, couleurs, tailles, longueurs.</summary>
Public Class cInfoListDestBon
    Private ReadOnly ids As New List(Of Integer)
    Private ReadOnly libelles As New List(Of String)

    Public Sub Add(ByVal id As Integer, ByVal libelle As String)
        ids.Add(id)
        libelles.Add(libelle)
    End Sub

    Public Sub Clear()
        ids.Clear()
        libelles.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return ids.Count
        End Get
    End Property

    ''' <summary>Position de l'id dans la liste, -1 s'il n'y est pas.</summary>
    Public Function GetPosFromId(ByVal id As Integer) As Integer
        Return ids.IndexOf(id)
    End Function

    Public Function GetId(ByVal pos As Integer) As Integer
        Return ids(pos)
    End Function

    Public Function GetLabel(ByVal pos As Integer) As String
        Return libelles(pos)
    End Function
End Class

Public Class SelectionInfoEventArgs
    Inherits EventArgs
    ''' <summary>Ligne de données de la cellule choisie (un seul article).</summary>
    Public Property Row As C1.Data.C1DataRow
    ''' <summary>La cellule couvre plusieurs articles (total, ligne de regroupement) ou n'a pas de ligne de données.</summary>
    Public Property MultipleSel As Boolean
    Public Property Couleur As String = ""
    Public Property Taille As String = ""
    Public Property Longueur As String = ""
End Class

Public Class SelectionDataEventArgs
    Inherits EventArgs
    Public Sub New(ByVal elem As gridElem)
        Me.Elem = elem
    End Sub
    Public ReadOnly Property Elem As gridElem
End Class

Public Class PrintCTLHeaderEventArgs
    Inherits EventArgs
    Public Sub New(ByVal gp As Syvoza.slCommun.CGridPrinter)
        GridPrinter = gp
    End Sub
    ''' <summary>Document en cours, où l'entête de la grille s'écrit.</summary>
    Public ReadOnly Property GridPrinter As Syvoza.slCommun.CGridPrinter
End Class

''' <summary>Requêtes paramétrées (@p0, @p1...) sur la base du programme.</summary>
Friend Module StVtDb
    Friend Function Table(ByVal sql As String, ByVal ParamArray valeurs() As Object) As DataTable
        Using cn As New SqlConnection(gDBConfigMgr.cxString), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To valeurs.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(valeurs(i), DBNull.Value))
            Next
            Dim t As New DataTable
            cn.Open()
            Using rd = cmd.ExecuteReader()
                t.Load(rd)
            End Using
            Return t
        End Using
    End Function

    ''' <summary>Article d'après son id (> 0) ou son code EAN : GetArtGeneralInfo (idArt = -1 s'il est inconnu).</summary>
    Friend Function InfoArticle(ByVal idArt As Long, ByVal ean As String) As Dictionary(Of String, String)
        Dim r As New Dictionary(Of String, String)
        Using cmd As New cProcExec("GetArtGeneralInfo")
            cmd.AddParam("idArt", idArt, ParameterDirection.InputOutput)
            cmd.AddParam("codeEAN", If(ean, ""), 15, ParameterDirection.InputOutput)
            For Each n In {"nomFourn", "nomMod", "nomSCat", "nomCat", "couleur", "taille", "longueur"}
                cmd.AddParam(n, "", 50, ParameterDirection.Output)
            Next
            cmd.Exec()
            r("idArt") = CStr(CLng(cmd.DblParamValue("idArt")))
            For Each n In {"codeEAN", "couleur", "taille", "longueur"}
                r(n) = If(cmd.StrParamValue(n), "")
            Next
        End Using
        Return r
    End Function
End Module

''' <summary>Regroupements des statistiques par fournisseur et catégorie (ordre des groupes de la grille).</summary>
Public Class StatFourn
    Public Enum TypeGrp
        PasTriParFournisseur = 0
        TriParFournisseur = 1
        TriFournisseurCategorie = 2
        TriParCategorie = 3
        TriCategorieFournisseur = 4
    End Enum
End Class
