Imports C1.Data

''' <summary>
''' Sélecteur d'éléments (magasins ou clients) : la liste des éléments et ceux choisis.
''' Les magasins sont ceux du poste de travail (dbo.magView, par la vue dbo.magSel) ; leur choix
''' est enregistré comme lignes de l'utilisateur connecté dans dbo.filterMag, que les vues lisent,
''' et relu au premier usage (sans choix enregistré : tous les magasins).
''' </summary>
Public Class cBaseElemSel

    Private ReadOnly _type As FilterTableType
    Private ReadOnly _ds As New C1DataSet With {.Name = "DSElemSel", .DataLibrary = "slDataLibrary", .SchemaClassName = "Syvoza.slDataLibrary.DataClass"}
    Private ReadOnly _elems As New C1DataView, _sel As New C1DataView
    Private _selIds As List(Of Integer)
    Private _saved As List(Of Integer)

    Public Sub New(ByVal type As FilterTableType)
        _type = type
        Dim vue As String = If(type = FilterTableType.Clients, "clientSel", "magSel")
        For Each dv In {_elems, _sel}
            dv.DataSet = _ds
            dv.TableViewName = vue
            dv.Sort = "raison_sociale"
        Next
    End Sub

    Private ReadOnly Property IsMag As Boolean
        Get
            Return _type <> FilterTableType.Clients
        End Get
    End Property

    ''' <summary>Lit les éléments et le choix enregistré, au premier usage.</summary>
    Private Sub Charger()
        If _selIds IsNot Nothing Then Return
        Dim choix As New List(Of Integer)
        If IsMag Then choix = Lignes("SELECT id FROM dbo.filterMag WHERE uid = dbo.current_uid()").Select(Function(l) CInt(l(0))).ToList()
        Dim filtre As New FilterConditions
        If IsMag Then filtre.Add(New FilterCondition(_ds, "magSel", "idPoste = " & CInt(slBase.defs.MyPoste.PosteId)))
        _ds.Fill(filtre, _elems.TableViewName)
        Dim ids = ListeIds()
        choix = choix.Where(Function(id) ids.Contains(id)).ToList()
        _selIds = New List(Of Integer)
        SetSelection(If(choix.Count = 0, ids, choix))
    End Sub

    ''' <summary>Relit les éléments et le choix enregistré (après un changement d'utilisateur ou de données).</summary>
    Public Sub Refresh()
        _selIds = Nothing
        Charger()
    End Sub

    ''' <summary>Choisit ces éléments (ceux de la liste seulement) et enregistre le choix.</summary>
    Public Sub SetSelection(ByVal ids As IEnumerable(Of Integer))
        Charger()
        Dim tous = ListeIds()
        _selIds = ids.Where(Function(id) tous.Contains(id)).Distinct().ToList()
        _sel.RowFilter = If(_selIds.Count = 0, "id = -1", "id IN (" & String.Join(",", _selIds) & ")")
        If IsMag Then
            Executer("DELETE FROM dbo.filterMag WHERE uid = dbo.current_uid()")
            If _selIds.Count > 0 Then
                Executer("INSERT INTO dbo.filterMag (uid, id) VALUES " & String.Join(", ", _selIds.Select(Function(x, i) "(dbo.current_uid(), @p" & i & ")")),
                         _selIds.Cast(Of Object).ToArray())
            End If
        End If
    End Sub

#Region "Eléments"
    ''' <summary>Tous les éléments (colonnes id, raison_sociale, initiales), triés par nom.</summary>
    Public ReadOnly Property ElemList As C1DataView
        Get
            Charger()
            Return _elems
        End Get
    End Property

    Public ReadOnly Property ElemCount As Integer
        Get
            Return ElemList.Count
        End Get
    End Property

    Public ReadOnly Property ElemIdList As List(Of Integer)
        Get
            Charger()
            Return ListeIds()
        End Get
    End Property

    Private Function ListeIds() As List(Of Integer)
        Return Enumerable.Range(0, _elems.Count).Select(Function(i) CInt(_elems(i)("id"))).ToList()
    End Function

    ''' <summary>Nom de l'élément, chaîne vide s'il n'est pas dans la liste.</summary>
    Public Function ElemName(ByVal id As Integer) As String
        Charger()
        For i As Integer = 0 To _elems.Count - 1
            If CInt(_elems(i)("id")) = id Then Return CStr(_elems(i)("raison_sociale"))
        Next
        Return ""
    End Function
#End Region

#Region "Choix"
    ''' <summary>Éléments choisis, triés par nom.</summary>
    Public ReadOnly Property SelectedElemList As C1DataView
        Get
            Charger()
            Return _sel
        End Get
    End Property

    Public ReadOnly Property SelectedElemCount As Integer
        Get
            Charger()
            Return _selIds.Count
        End Get
    End Property

    Public ReadOnly Property SelectedElemListOfInt As List(Of Integer)
        Get
            Return Enumerable.Range(0, SelectedElemList.Count).Select(Function(i) CInt(_sel(i)("id"))).ToList()
        End Get
    End Property

    Public ReadOnly Property AllElemSelected As Boolean
        Get
            Return SelectedElemCount = ElemCount
        End Get
    End Property

    ''' <summary>Noms des éléments choisis, séparés par des virgules.</summary>
    Public ReadOnly Property SelectedElemName As String
        Get
            Return String.Join(", ", SelectedElemListOfInt.Select(Function(id) ElemName(id)))
        End Get
    End Property

    ''' <summary>Libellé du choix pour les titres et en-têtes.</summary>
    Public ReadOnly Property Title As String
        Get
            If AllElemSelected Then Return If(IsMag, "Tous les magasins", "Tous les clients")
            Return SelectedElemName
        End Get
    End Property

    ''' <summary>Élément choisi seul (le premier choisi) ; l'affecter le choisit seul.</summary>
    Public Property MonoSelection As Integer
        Get
            Dim l = SelectedElemListOfInt
            Return If(l.Count = 0, 0, l(0))
        End Get
        Set(ByVal value As Integer)
            SetSelection({value})
        End Set
    End Property

    ''' <summary>Ne garde qu'un élément choisi.</summary>
    Public Sub InitMonoSelection()
        Dim id As Integer = MonoSelection
        If id = 0 AndAlso ElemCount > 0 Then id = CInt(_elems(0)("id"))
        MonoSelection = id
    End Sub

    Public Sub SaveMagSelection()
        _saved = SelectedElemListOfInt
    End Sub

    Public Sub RestoreMagSelection()
        If _saved IsNot Nothing Then SetSelection(_saved)
    End Sub
#End Region

End Class
