''' <summary>Choix d'un élément dans une liste : Result est son libellé, ResultValue sa valeur.</summary>
Public Class frmList
    Inherits Form

    ''' <summary>
    ''' IntegralHeight off lets the docked list fill the whole client area instead of snapping to a
    ''' whole number of rows.
    ''' </summary>
    Private ReadOnly lstItems As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    ''' <summary>
    ''' Each button carries a DialogResult, so a click closes the modal form with that result
    ''' without any Click handler.
    ''' </summary>
    Private ReadOnly btOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private ReadOnly btCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim bas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        bas.Controls.AddRange(New Control() {btCancel, btOK})
        Controls.AddRange(New Control() {lstItems, bas})
        Size = New Size(320, 420)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        AcceptButton = btOK
        CancelButton = btCancel
        AddHandler lstItems.DoubleClick, Sub() If lstItems.SelectedItem IsNot Nothing Then DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Texte du bouton d'annulation.</summary>
    Public Property CancelButtonLabel As String
        Get
            Return btCancel.Text
        End Get
        Set(ByVal value As String)
            btCancel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Result and ResultValue are written only by ShowDialog(title, …) after OK with a selected
    ''' item, so a Cancel keeps the previous values; Result starts empty.
    ''' </summary>
    Public ReadOnly Property Result As String = ""
    Public ReadOnly Property ResultValue As Integer

    ''' <summary>Montre la liste (ses éléments exposent displayMember et valueMember) ; OK rend l'élément choisi.</summary>
    Public Overloads Function ShowDialog(ByVal title As String, ByVal list As IList, ByVal displayMember As String, ByVal valueMember As String) As DialogResult
        Text = title
        ' The items must expose the members named next, since the label comes from displayMember
        ' and SelectedValue from valueMember.
        lstItems.DataSource = list
        lstItems.DisplayMember = displayMember
        lstItems.ValueMember = valueMember
        Dim res As DialogResult = ShowDialog()
        If res = DialogResult.OK Then
            ' OK with nothing selected, such as an empty list confirmed with Enter, is reported as
            ' Cancel and leaves Result unchanged.
            If lstItems.SelectedItem Is Nothing Then Return DialogResult.Cancel
            _Result = lstItems.GetItemText(lstItems.SelectedItem)
            ' The value member must convert to Integer, otherwise CInt throws.
            _ResultValue = CInt(lstItems.SelectedValue)
        End If
        Return res
    End Function

End Class

''' <summary>Filtre des lignes d'un résultat par fournisseurs et catégories (listes vides : pas de filtre).</summary>
Public Class frmRecherchePostFilter
    Inherits Form

    Private ReadOnly lstFourn As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private ReadOnly lstCateg As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Text = "Filtre du résultat"
        Size = New Size(560, 420)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        Dim tbl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 2}
        tbl.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tbl.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tbl.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        tbl.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        tbl.Controls.Add(New Label With {.Text = "Fournisseurs", .AutoSize = True}, 0, 0)
        tbl.Controls.Add(New Label With {.Text = "Catégories", .AutoSize = True}, 1, 0)
        tbl.Controls.Add(lstFourn, 0, 1)
        tbl.Controls.Add(lstCateg, 1, 1)
        Dim btOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim btCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
        Dim bas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        bas.Controls.AddRange(New Control() {btCancel, btOK})
        Controls.AddRange(New Control() {tbl, bas})
        AcceptButton = btOK
        CancelButton = btCancel
    End Sub

    ''' <summary>
    ''' Both lists are only appended to, never cleared, so a second OK on the same form adds its ids
    ''' after the first ones.
    ''' </summary>
    Public ReadOnly Property FournFilterList As New List(Of Integer)
    Public ReadOnly Property CategFilterList As New List(Of Integer)

    ''' <summary>Montre les fournisseurs et catégories, cochés d'après les listes données.</summary>
    Public Overloads Function ShowDialog(ByVal fournList As List(Of Integer), ByVal catList As List(Of Integer)) As DialogResult
        ' Only suppliers with type = 1 are listed, sorted by name; an item starts checked when its
        ' id is in the list given.
        Remplir(lstFourn, "SELECT id, raison_sociale FROM dbo.fournmag WHERE type = 1 ORDER BY raison_sociale", fournList)
        Remplir(lstCateg, "SELECT id, nom FROM dbo.categorie ORDER BY nom", catList)
        Dim res As DialogResult = ShowDialog()
        If res = DialogResult.OK Then
            ' The ids of the checked items, in the order the list shows them.
            FournFilterList.AddRange(lstFourn.CheckedItems.Cast(Of ListItem).Select(Function(x) x.ID))
            CategFilterList.AddRange(lstCateg.CheckedItems.Cast(Of ListItem).Select(Function(x) x.ID))
        End If
        Return res
    End Function

    Private Shared Sub Remplir(ByVal lst As CheckedListBox, ByVal sql As String, ByVal coches As List(Of Integer))
        For Each l In Lignes(sql)
            ' Column 0 is the id and column 1 the label; a null list checks nothing, and each call
            ' adds rows again on top of earlier ones.
            lst.Items.Add(New ListItem(CStr(l(1)), CInt(l(0))), coches IsNot Nothing AndAlso coches.Contains(CInt(l(0))))
        Next
    End Sub

End Class
