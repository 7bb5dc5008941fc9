''' <summary>
''' Entête d'un modèle (SetModelData : nom, fournisseur, catégories, critères, observations) et de
''' l'article choisi dans la grille (RefreshInfo : couleur, taille, longueur, code, EAN).
''' FixeCoulLong(True) : la couleur et la longueur sont celles de l'article consulté, elles restent.
''' </summary>
Public Class ucDetArt
    Inherits UserControl

    Protected gbDet As GroupBox
    Protected C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Protected lblModText, lblMod, lblFournText, lblFourn, lblCatText, lblCateg, lblScatText, lblSCat,
              lblCoulText, lblCoul, lblLongText, lblLong, lblTailleText, lblTaille, lblCBText, lblCodeB,
              lblCritText, lblCrit, lblEANText, lblEAN, lblObsText, lblObs As Label
    Private coulLongFixe As Boolean

    Public Sub New()
        C1Sizer1 = New C1.Win.C1Sizer.C1Sizer With {.Name = "C1Sizer1", .Dock = DockStyle.Fill}
        gbDet = New GroupBox With {.Name = "gbDet", .Dock = DockStyle.Fill, .Text = "Article"}
        ' Deux colonnes de (libellé, valeur) de 15 points de haut ; la droite reste aux héritiers.
        lblModText = Libelle("Modèle :", 0, 0) : lblMod = Valeur(0, 0)
        lblFournText = Libelle("Fournisseur :", 1, 0) : lblFourn = Valeur(1, 0)
        lblCatText = Libelle("Catégorie :", 0, 1) : lblCateg = Valeur(0, 1)
        lblScatText = Libelle("Sous-cat. :", 1, 1) : lblSCat = Valeur(1, 1)
        lblCoulText = Libelle("Couleur :", 0, 2) : lblCoul = Valeur(0, 2)
        lblLongText = Libelle("Longueur :", 1, 2) : lblLong = Valeur(1, 2)
        lblTailleText = Libelle("Taille :", 0, 3) : lblTaille = Valeur(0, 3)
        lblCBText = Libelle("Code B. :", 1, 3) : lblCodeB = Valeur(1, 3)
        lblCritText = Libelle("Critères :", 0, 4) : lblCrit = Valeur(0, 4)
        lblEANText = Libelle("EAN :", 1, 4) : lblEAN = Valeur(1, 4)
        lblObsText = Libelle("Obs. :", 0, 5) : lblObs = Valeur(0, 5)
        lblObs.Width = 430
        gbDet.Controls.Add(C1Sizer1)
        Controls.Add(gbDet)
        Size = New Size(745, 115)
    End Sub

    Private Function Libelle(ByVal texte As String, ByVal col As Integer, ByVal ligne As Integer) As Label
        Dim l As New Label With {.Text = texte, .AutoSize = False, .ForeColor = Color.RoyalBlue,
                                 .Location = New Point(4 + col * 255, 2 + ligne * 15), .Size = New Size(78, 15)}
        C1Sizer1.Controls.Add(l)
        Return l
    End Function

    Private Function Valeur(ByVal col As Integer, ByVal ligne As Integer) As Label
        Dim l As New Label With {.AutoSize = False, .AutoEllipsis = True, .UseMnemonic = False, .ForeColor = Color.Navy,
                                 .Location = New Point(84 + col * 255, 2 + ligne * 15), .Size = New Size(170, 15)}
        C1Sizer1.Controls.Add(l)
        Return l
    End Function

    ''' <summary>Observations du modèle.</summary>
    Public ReadOnly Property Observation As String
        Get
            Return lblObs.Text
        End Get
    End Property

    Public Sub FixeCoulLong(ByVal fixe As Boolean)
        coulLongFixe = fixe
    End Sub

    ''' <summary>Lit le modèle en base et l'affiche ; rend son nom ("" s'il est inconnu).</summary>
    Public Function SetModelData(ByVal idMod As Integer) As String
        For Each l In {lblMod, lblFourn, lblCateg, lblSCat, lblCrit, lblObs, lblCoul, lblLong, lblTaille, lblCodeB, lblEAN}
            l.Text = ""
        Next
        Dim t = StVtDb.Table("SELECT nom, reference, fourn, cat, scat, crit, observations FROM dbo.stvtmodele WHERE id = @p0", idMod)
        If t.Rows.Count = 0 Then Return ""
        Dim m = t.Rows(0)
        Dim ref = m("reference").ToString()
        lblMod.Text = m("nom").ToString() & If(ref <> "", " (" & ref & ")", "")
        lblFourn.Text = m("fourn").ToString()
        lblCateg.Text = m("cat").ToString()
        lblSCat.Text = m("scat").ToString()
        lblCrit.Text = m("crit").ToString()
        lblObs.Text = m("observations").ToString()
        Return m("nom").ToString()
    End Function

    ''' <summary>Efface l'article (la couleur et la longueur restent si elles sont fixées).</summary>
    Public Sub CleanInfo()
        RefreshInfo("", "", "", 0, "")
    End Sub

    Public Sub RefreshInfo(ByVal coul As String, ByVal tail As String, ByVal longueur As String, ByVal idArt As Long, ByVal ean As String)
        If Not coulLongFixe OrElse coul <> "" Then lblCoul.Text = coul
        If Not coulLongFixe OrElse longueur <> "" Then lblLong.Text = longueur
        lblTaille.Text = tail
        lblCodeB.Text = If(idArt > 0, CStr(idArt), "")
        lblEAN.Text = ean
    End Sub

    ''' <summary>Article d'une ligne de données de la grille (colonne idArt), lu en base.</summary>
    Public Sub RefreshInfo(ByVal row As C1.Data.C1DataRow)
        Dim v = If(row Is Nothing, Nothing, row("idArt"))
        Dim idArt As Long = If(v Is Nothing OrElse IsDBNull(v), 0, CLng(v))
        If idArt <= 0 Then CleanInfo() : Exit Sub
        Dim a = StVtDb.InfoArticle(idArt, "")
        RefreshInfo(a("couleur"), a("taille"), a("longueur"), idArt, a("codeEAN"))
    End Sub

End Class
