Imports Syvoza.slCommun

''' <summary>
''' Filtre produit des écrans de recherche : fournisseur, catégorie, sous-catégorie, modèle, critère
''' (-1 : tous) et code barre. Filter est la condition SQL que les écrans ajoutent à leurs
''' remplissages ; IdArt l'article du code barre (-1 aucun, -2 code mal formé, -3 article inconnu) ;
''' Entrée dans le code barre lève FindArt. Ce contrôle nu est celui que pose le concepteur : l'écran
''' le remplace par ucProdFilter ou ucProdFilterQuick, qui reprennent ses réglages.
''' </summary>
Public Class ucBaseProdFilter
    Inherits UserControl

    ''' <summary>
    ''' Raised by Liste_Changee once per selection change that happens outside Init and Restreint,
    ''' and by every text change in the barcode box. Property setters used after loading also raise
    ''' it, because Choisit's SelectedIndex change reaches Liste_Changee.
    ''' </summary>
    Public Event FilterChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised only when Enter is pressed in the barcode box.
    ''' </summary>
    Public Event FindArt(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' These stay Nothing in this base control and are created by the derived constructors. Every
    ''' method checks for Nothing, so ucProdFilterQuick works without cbMod and cbCrit.
    ''' </summary>
    Protected cbFourn, cbCat, cbSCat, cbMod, cbCrit As ComboBox
    Protected tbCodeB As TextBox
    ''' <summary>
    ''' Label and field pairs, in the order AjouteChamp added them. OnLayout places them in that
    ''' order, and OnLoad uses an empty list to recognise the bare designer control.
    ''' </summary>
    Private ReadOnly champs As New List(Of Control())
    ''' <summary>
    ''' Stored selections, with -1 meaning all. The getters fall back to them until the lists are
    ''' loaded, or when the list is missing or has no selection.
    ''' </summary>
    Private _idFourn, _idCat, _idSCat, _idMod, _idCrit As Long
    Private _allowBarCode As Boolean = True
    ''' <summary>
    ''' listesChargees gates Choix and Choisit. enChargement makes Liste_Changee ignore the
    ''' selection changes caused by Init and Restreint themselves.
    ''' </summary>
    Private listesChargees, enChargement As Boolean

    Public Sub New()
        ' -1 is the id of the "(Tous)" row that Lie puts first in each list.
        _idFourn = -1 : _idCat = -1 : _idSCat = -1 : _idMod = -1 : _idCrit = -1
    End Sub

#Region "Réglages"
    Public Property AllowBarCode As Boolean
        Get
            Return _allowBarCode
        End Get
        Set(ByVal value As Boolean)
            _allowBarCode = value
            ' Relayout so OnLayout shows or hides the barcode pair and recomputes the rows.
            PerformLayout()
        End Set
    End Property

    ''' <summary>Le code 0 (ventes diverses) est accepté.</summary>
    Public Property AllowZeroBarCode As Boolean

    ''' <summary>
    ''' The getter reads the selected row once the lists are loaded. The setter stores the value and
    ''' selects it. Example: idFourn = 7 set before loading is kept in _idFourn, and Init later
    ''' selects id 7, or "(Tous)" if 7 is not in the list.
    ''' </summary>
    Public Property idFourn As Long
        Get
            Return Choix(cbFourn, _idFourn)
        End Get
        Set(ByVal value As Long)
            _idFourn = value : Choisit(cbFourn, value)
        End Set
    End Property

    Public Property idCat As Long
        Get
            Return Choix(cbCat, _idCat)
        End Get
        Set(ByVal value As Long)
            _idCat = value : Choisit(cbCat, value)
        End Set
    End Property

    Public Property idSCat As Long
        Get
            Return Choix(cbSCat, _idSCat)
        End Get
        Set(ByVal value As Long)
            _idSCat = value : Choisit(cbSCat, value)
        End Set
    End Property

    Public Property idMod As Long
        Get
            Return Choix(cbMod, _idMod)
        End Get
        Set(ByVal value As Long)
            _idMod = value : Choisit(cbMod, value)
        End Set
    End Property

    Public Property idCrit As Long
        Get
            Return Choix(cbCrit, _idCrit)
        End Get
        Set(ByVal value As Long)
            _idCrit = value : Choisit(cbCrit, value)
        End Set
    End Property

    ''' <summary>Reprend la place et les réglages du contrôle posé par le concepteur.</summary>
    Protected Sub CopyFrom(ByVal modele As ucBaseProdFilter)
        ' Takes the designer control's values through its getters. That control has no lists, so
        ' they return its stored ids. They are written straight into the fields, because Init
        ' applies them once the lists exist.
        Name = modele.Name : Location = modele.Location : Size = modele.Size
        Anchor = modele.Anchor : Dock = modele.Dock : TabIndex = modele.TabIndex
        AllowBarCode = modele.AllowBarCode : AllowZeroBarCode = modele.AllowZeroBarCode
        _idFourn = modele.idFourn : _idCat = modele.idCat : _idSCat = modele.idSCat
        _idMod = modele.idMod : _idCrit = modele.idCrit
    End Sub
#End Region

#Region "Résultat"
    ''' <summary>
    ''' Builds the conditions with AND, from the getters, and ignores the barcode. Example: idFourn
    ''' 3 and idCrit 5 give "idFourn = 3 AND idMod in (select idMod from dbo.mod_crit where idCrit =
    ''' 5)". Everything at -1 gives "".
    ''' </summary>
    Public ReadOnly Property Filter As String
        Get
            Dim f As New List(Of String)
            If idFourn <> -1 Then f.Add("idFourn = " & idFourn)
            If idCat <> -1 Then f.Add("idCat = " & idCat)
            If idSCat <> -1 Then f.Add("idSCat = " & idSCat)
            If idMod <> -1 Then f.Add("idMod = " & idMod)
            If idCrit <> -1 Then f.Add("idMod in (select idMod from dbo.mod_crit where idCrit = " & idCrit & ")")
            Return String.Join(" AND ", f)
        End Get
    End Property

    Public ReadOnly Property HasFilter As Boolean
        Get
            Return Filter.Length <> 0
        End Get
    End Property

    Public ReadOnly Property HasFournFilter As Boolean
        Get
            Return idFourn <> -1
        End Get
    End Property

    ''' <summary>Article du code barre : son code article, ou son code EAN.</summary>
    Public ReadOnly Property IdArt As Long
        Get
            ' Without a barcode box, or with AllowBarCode off, the result is -1 as for an empty
            ' entry.
            Dim s = If(tbCodeB Is Nothing OrElse Not AllowBarCode, "", tbCodeB.Text.Trim())
            If s = "" Then Return -1
            ' Like "*[!0-9]*" matches any character that is not a digit. The 15-character cap
            ' keeps CLng within Long range.
            If s.Length > 15 OrElse s Like "*[!0-9]*" Then Return -2
            Dim n = CLng(s)
            If n = 0 Then Return If(AllowZeroBarCode, 0, -2)
            ' The number is tried first as an article code, then the original text as an EAN.
            ' Example: "0012" looks up article 12, then the EAN "0012" with its zeros kept, and
            ' gives -3 if both fail.
            Dim id = CLng(StVtDb.InfoArticle(n, "")("idArt"))
            If id > 0 Then Return id
            id = CLng(StVtDb.InfoArticle(0, s)("idArt"))
            Return If(id > 0, id, -3)
        End Get
    End Property

    ''' <summary>
    ''' Shared source of FormatedTextResult and GetFilterHeader; criteria left at -1 give no line.
    ''' </summary>
    Private Function Lignes() As List(Of String)
        Dim l As New List(Of String)
        Ligne(l, "Fournisseur", cbFourn, idFourn)
        Ligne(l, "Catégorie", cbCat, idCat)
        Ligne(l, "Sous-catégorie", cbSCat, idSCat)
        Ligne(l, "Modèle", cbMod, idMod)
        Ligne(l, "Critère", cbCrit, idCrit)
        Return l
    End Function

    Private Sub Ligne(ByVal l As List(Of String), ByVal titre As String, ByVal cb As ComboBox, ByVal id As Long)
        ' Before loading, or without the list, the id is shown instead of the name. Example:
        ' "Catégorie : n° 4". In ucProdFilterQuick a model copied from the designer control still
        ' filters and shows this way.
        If id <> -1 Then l.Add(titre & " : " & If(cb IsNot Nothing AndAlso listesChargees, cb.Text, "n° " & id))
    End Sub

    ''' <summary>Le filtre en texte, une ligne par critère.</summary>
    Public ReadOnly Property FormatedTextResult As String
        Get
            Return String.Join(vbCrLf, Lignes())
        End Get
    End Property

    ''' <summary>Table d'entête d'impression du filtre, une ligne par critère.</summary>
    Public Function GetFilterHeader(ByVal cp As CGridPrinter) As C1.C1Preview.RenderTable
        Dim t = cp.PrepareHeaderTable()
        Dim l = Lignes()
        For i As Integer = 0 To l.Count - 1
            ' One row per criterion, all in column 0, from row 0.
            t.Cells(i, 0).Text = l(i)
        Next
        Return t
    End Function
#End Region

#Region "Listes"
    ''' <summary>(Re)charge les listes ; keepSelection faux : reprend les valeurs données aux propriétés.</summary>
    Public Sub Init(ByVal keepSelection As Boolean)
        ' Rebinding resets the selections, so the current choices are saved first. With
        ' keepSelection false, the values last given through the properties or CopyFrom come back,
        ' and later choices made by the user are dropped.
        If keepSelection AndAlso listesChargees Then
            _idFourn = idFourn : _idCat = idCat : _idSCat = idSCat : _idMod = idMod : _idCrit = idCrit
        End If
        ' Binding and Choisit raise SelectedIndexChanged. Without this flag, each would run
        ' Restreint and raise FilterChanged halfway through loading. Init itself raises no
        ' FilterChanged.
        enChargement = True
        Try
            Lie(cbFourn, "SELECT id, nom FROM dbo.stvtfourn ORDER BY nom")
            Lie(cbCat, "SELECT id, nom FROM dbo.categorie ORDER BY nom")
            Lie(cbSCat, "SELECT id, nom, idcat FROM dbo.souscategorie ORDER BY nom")
            Lie(cbMod, "SELECT id, nom, idfourn, idcat, idscat FROM dbo.stvtmodele ORDER BY nom")
            Lie(cbCrit, "SELECT id, nom FROM dbo.critere ORDER BY nom")
            ' Must be set before the Choisit calls below, which do nothing until it is true.
            listesChargees = True
            ' Supplier and category are chosen first, and Restreint narrows sub-categories and
            ' models. The sub-category is then chosen and models are narrowed again, and the model
            ' comes last, so it is searched in the final list. A stored id no longer listed falls
            ' back to "(Tous)".
            Choisit(cbFourn, _idFourn) : Choisit(cbCat, _idCat) : Restreint()
            Choisit(cbSCat, _idSCat) : Restreint()
            Choisit(cbMod, _idMod) : Choisit(cbCrit, _idCrit)
        Finally
            enChargement = False
        End Try
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Loads once, at run time, and only in a derived control that has fields, so the designer
        ' and the bare control run no queries.
        If Not listesChargees AndAlso Not DesignMode AndAlso champs.Count > 0 Then Init(False)
    End Sub

    ''' <summary>
    ''' A missing list is skipped. The "(Tous)" row with id -1 is inserted at index 0, and the
    ''' DataView lets Restreint narrow the list with RowFilter on the idcat, idfourn and idscat
    ''' columns.
    ''' </summary>
    Private Shared Sub Lie(ByVal cb As ComboBox, ByVal sql As String)
        If cb Is Nothing Then Exit Sub
        Dim t = StVtDb.Table(sql)
        Dim tous = t.NewRow()
        tous("id") = -1 : tous("nom") = "(Tous)"
        t.Rows.InsertAt(tous, 0)
        cb.DisplayMember = "nom"
        cb.ValueMember = "id"
        cb.DataSource = New DataView(t)
    End Sub

    Private Function Choix(ByVal cb As ComboBox, ByVal defaut As Long) As Long
        ' With no selection (SelectedIndex -1), the stored value is returned rather than an error.
        If cb Is Nothing OrElse Not listesChargees OrElse cb.SelectedIndex < 0 Then Return defaut
        Return CLng(CType(cb.SelectedItem, DataRowView)("id"))
    End Function

    ''' <summary>
    ''' Searches the view as filtered. An id not found selects index 0, which is "(Tous)" because
    ''' every RowFilter keeps id = -1. Setting SelectedIndex raises SelectedIndexChanged.
    ''' </summary>
    Private Sub Choisit(ByVal cb As ComboBox, ByVal id As Long)
        If cb Is Nothing OrElse Not listesChargees Then Exit Sub
        Dim dv = CType(cb.DataSource, DataView)
        Dim pos = 0
        For i As Integer = 0 To dv.Count - 1
            If CLng(dv(i)("id")) = id Then pos = i : Exit For
        Next
        cb.SelectedIndex = pos
    End Sub

    ''' <summary>Sous-catégories de la catégorie, modèles du fournisseur et des catégories choisis.</summary>
    Private Sub Restreint()
        If cbSCat IsNot Nothing Then
            ' Read before the filter changes, since a new RowFilter can move the selection.
            ' Choisit then restores it if it is still listed.
            Dim garde = idSCat
            CType(cbSCat.DataSource, DataView).RowFilter = If(idCat = -1, "", "id = -1 OR idcat = " & idCat)
            Choisit(cbSCat, garde)
        End If
        If cbMod IsNot Nothing Then
            Dim garde = idMod
            Dim f As New List(Of String)
            If idFourn <> -1 Then f.Add("idfourn = " & idFourn)
            If idCat <> -1 Then f.Add("idcat = " & idCat)
            If idSCat <> -1 Then f.Add("idscat = " & idSCat)
            ' Example: idFourn 3 and idSCat 9 give "id = -1 OR (idfourn = 3 AND idscat = 9)". No
            ' choice removes the filter.
            CType(cbMod.DataSource, DataView).RowFilter = If(f.Count = 0, "", "id = -1 OR (" & String.Join(" AND ", f) & ")")
            Choisit(cbMod, garde)
        End If
    End Sub
#End Region

#Region "Champs"
    Protected Function NouvelleListe() As ComboBox
        ' DropDownList allows only listed rows. Every list shares Liste_Changee.
        Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        AddHandler cb.SelectedIndexChanged, AddressOf Liste_Changee
        Return cb
    End Function

    Protected Sub NouveauCodeBarre()
        tbCodeB = New TextBox
        ' Raised on each keystroke, although Filter ignores the barcode.
        AddHandler tbCodeB.TextChanged, Sub() RaiseEvent FilterChanged(Me, EventArgs.Empty)
        AddHandler tbCodeB.KeyDown, AddressOf CodeBarre_KeyDown
        AjouteChamp("Code barre", tbCodeB)
    End Sub

    ''' <summary>
    ''' Only the pair is recorded here; sizes and positions come from OnLayout.
    ''' </summary>
    Protected Sub AjouteChamp(ByVal libelle As String, ByVal champ As Control)
        Dim l As New Label With {.Text = libelle & " :", .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
        Controls.Add(l)
        Controls.Add(champ)
        champs.Add({l, champ})
    End Sub

    Private Sub Liste_Changee(ByVal sender As Object, ByVal e As EventArgs)
        If enChargement Then Exit Sub
        enChargement = True
        Try
            ' Model and criterion do not narrow other lists, and Restreint's own selections are
            ' ignored thanks to the flag.
            If sender IsNot cbMod AndAlso sender IsNot cbCrit Then Restreint()
        Finally
            enChargement = False
        End Try
        RaiseEvent FilterChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub CodeBarre_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Keeps the Enter key from being passed on to the text box.
            e.SuppressKeyPress = True
            RaiseEvent FindArt(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>Champs l'un sous l'autre, ou deux par ligne si la place le permet.</summary>
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        ' Two columns from 520 pixels of width. nb is the row count, rounded up over the visible
        ' fields.
        Dim parLigne = If(ClientSize.Width >= 520, 2, 1)
        Dim larg = ClientSize.Width \ parLigne, i = 0
        ' Lignes de 25 points, resserrées (21 au moins) quand la hauteur donnée ne les contient pas.
        Dim nb = (champs.Where(Function(p) p(1) IsNot tbCodeB OrElse AllowBarCode).Count + parLigne - 1) \ parLigne
        ' Example: 6 visible fields, 2 per row, so nb = 3. With a height of 70, (70 - 2) \ 3 = 22,
        ' which falls within 21..25, giving rows of 22.
        Dim pas = Math.Max(21, Math.Min(25, (ClientSize.Height - 2) \ Math.Max(1, nb)))
        For Each p In champs
            ' A hidden barcode pair takes no slot, because i is not advanced.
            Dim vu = p(1) IsNot tbCodeB OrElse AllowBarCode
            p(0).Visible = vu : p(1).Visible = vu
            If Not vu Then Continue For
            Dim x = (i Mod parLigne) * larg, y = (i \ parLigne) * pas + 2
            p(0).SetBounds(x + 2, y, 104, 21)
            ' The label is 104 wide, and the field starts after it with at least 40 of width.
            ' Example: a column of 300 gives a field 188 wide.
            p(1).SetBounds(x + 108, y, Math.Max(40, larg - 112), 21)
            i += 1
        Next
    End Sub
#End Region

End Class

''' <summary>Filtre produit complet.</summary>
Public Class ucProdFilter
    Inherits ucBaseProdFilter

    ''' <summary>
    ''' The order of AjouteChamp sets the display order. CopyFrom comes last, so its AllowBarCode
    ''' relayout sees the fields. The lists load later, in OnLoad.
    ''' </summary>
    Public Sub New(ByVal modele As ucBaseProdFilter)
        cbFourn = NouvelleListe() : AjouteChamp("Fournisseur", cbFourn)
        cbCat = NouvelleListe() : AjouteChamp("Catégorie", cbCat)
        cbSCat = NouvelleListe() : AjouteChamp("Sous-catégorie", cbSCat)
        cbMod = NouvelleListe() : AjouteChamp("Modèle", cbMod)
        cbCrit = NouvelleListe() : AjouteChamp("Critère", cbCrit)
        NouveauCodeBarre()
        CopyFrom(modele)
    End Sub
End Class

''' <summary>Filtre produit simplifié des postes lents : sans les listes des modèles et des critères.</summary>
Public Class ucProdFilterQuick
    Inherits ucBaseProdFilter

    ''' <summary>
    ''' cbMod and cbCrit stay Nothing. Choix then returns the stored idMod and idCrit, so values
    ''' copied from the designer control still enter Filter.
    ''' </summary>
    Public Sub New(ByVal modele As ucBaseProdFilter)
        cbFourn = NouvelleListe() : AjouteChamp("Fournisseur", cbFourn)
        cbCat = NouvelleListe() : AjouteChamp("Catégorie", cbCat)
        cbSCat = NouvelleListe() : AjouteChamp("Sous-catégorie", cbSCat)
        NouveauCodeBarre()
        CopyFrom(modele)
    End Sub
End Class
