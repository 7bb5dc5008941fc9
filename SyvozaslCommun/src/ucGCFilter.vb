''' <summary>
''' Filtre du type de vente : toutes les ventes, hors commandes GC, commandes GC seules ;
''' ExtendGCOptions ajoute les ventes aux clients GC et les commandes internes.
''' </summary>
Public Class ucGCFilter
    Inherits UserControl

    ''' <summary>L'utilisateur a changé de type de vente.</summary>
    Public Event GCFilterChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private ReadOnly cbMode As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill}
    Private _mode As GCFilterMode = GCFilterMode.All
    Private _setting As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Size = New Size(180, 21)
        cbMode.DisplayMember = "Value"
        cbMode.ValueMember = "ID"
        Controls.Add(cbMode)
        SetItems(New ListItem("Toutes les ventes", GCFilterMode.All),
                 New ListItem("Hors commandes GC", GCFilterMode.NoneGCOnly),
                 New ListItem("Commandes GC seules", GCFilterMode.GCOnly))
        AddHandler cbMode.SelectedIndexChanged, AddressOf ModeChanged
    End Sub

    Private Sub SetItems(ByVal ParamArray items() As ListItem)
        _setting = True
        cbMode.Items.AddRange(items)
        _setting = False
        SelectedMode = _mode
    End Sub

    ''' <summary>Ajoute les ventes aux clients GC et les commandes internes.</summary>
    Public Sub ExtendGCOptions()
        SetItems(New ListItem("Clients GC", GCFilterMode.ClientOnly), New ListItem("Commandes internes", GCFilterMode.Internal))
    End Sub

    Private Sub ModeChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _setting OrElse cbMode.SelectedItem Is Nothing Then Return
        _mode = CType(CType(cbMode.SelectedItem, ListItem).ID, GCFilterMode)
        RaiseEvent GCFilterChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Type de vente choisi.</summary>
    Public Property SelectedMode As GCFilterMode
        Get
            Return _mode
        End Get
        Set(ByVal value As GCFilterMode)
            _mode = value
            _setting = True
            cbMode.SelectedItem = cbMode.Items.Cast(Of ListItem).FirstOrDefault(Function(i) i.ID = value)
            _setting = False
        End Set
    End Property

    ''' <summary>Le choix ne garde que des commandes GC (GC seules, clients GC ou internes).</summary>
    Public ReadOnly Property IsTypeGC As Boolean
        Get
            Return _mode = GCFilterMode.GCOnly OrElse _mode = GCFilterMode.ClientOnly OrElse _mode = GCFilterMode.Internal
        End Get
    End Property

    ''' <summary>Texte du choix pour les en-têtes d'impression.</summary>
    Public ReadOnly Property GetPrintableText As String
        Get
            Dim item = cbMode.Items.Cast(Of ListItem).FirstOrDefault(Function(i) i.ID = _mode)
            Return "Type de vente : " & If(item Is Nothing, "", item.Value)
        End Get
    End Property

End Class
