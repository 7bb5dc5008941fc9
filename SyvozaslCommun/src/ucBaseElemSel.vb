''' <summary>
''' Contrôle de choix des éléments d'un sélecteur (cBaseElemSel, par défaut les magasins) :
''' le titre, le libellé du choix et un bouton qui ouvre la liste à cocher ; en choix unique, une
''' liste déroulante. InitSelectionMode le remplit ; le choix va au sélecteur.
''' </summary>
Public Class ucBaseElemSel
    Inherits UserControl

    ''' <summary>L'utilisateur a changé le choix.</summary>
    Public Event SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private ReadOnly lblTitle As New Label With {.AutoSize = True, .Location = New Point(0, 4)}
    Private ReadOnly lblChoix As New Label With {.AutoEllipsis = True, .BorderStyle = BorderStyle.Fixed3D, .Location = New Point(70, 0), .Height = 21}
    Private ReadOnly btChoix As New Button With {.Text = "...", .Width = 30, .Height = 21}
    Private ReadOnly cbChoix As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(70, 0), .Visible = False}
    Private _mono As Integer
    Private _init As Boolean

    ''' <summary>Sélecteur dont le contrôle montre et change le choix.</summary>
    Public Property Selector As cBaseElemSel = gMagSelector
    ''' <summary>Un seul élément se choisit, dans une liste déroulante.</summary>
    Public Property SingleSelection As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Size = New Size(300, 22)
        Controls.AddRange(New Control() {lblTitle, lblChoix, btChoix, cbChoix})
        AddHandler Resize, Sub() Placer()
        AddHandler btChoix.Click, AddressOf Choisir
        AddHandler cbChoix.SelectedIndexChanged, AddressOf MonoChoisi
        Placer()
    End Sub

    Private Sub Placer()
        lblChoix.Width = Math.Max(20, Width - lblChoix.Left - btChoix.Width - 2)
        btChoix.Location = New Point(Width - btChoix.Width, 0)
        cbChoix.Width = Math.Max(20, Width - cbChoix.Left)
    End Sub

    ' Replace aussi après la mise à l'échelle de l'écran (police), qui agrandit les contrôles enfants.
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        Placer()
    End Sub

    Public Property Title As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    ''' <summary>Élément choisi en choix unique (0 : le premier choisi du sélecteur).</summary>
    Public Property MonoSelectionId As Integer
        Get
            Return _mono
        End Get
        Set(ByVal value As Integer)
            _mono = value
            If cbChoix.Visible Then cbChoix.SelectedValue = value
        End Set
    End Property

    ''' <summary>Remplit le contrôle d'après le sélecteur et le mode de choix.</summary>
    Public Sub InitSelectionMode()
        lblChoix.Visible = Not SingleSelection
        btChoix.Visible = Not SingleSelection
        cbChoix.Visible = SingleSelection
        If SingleSelection Then
            _init = True
            cbChoix.DisplayMember = "raison_sociale"
            cbChoix.ValueMember = "id"
            cbChoix.DataSource = Selector.ElemList
            _init = False
            If _mono = 0 OrElse Not Selector.ElemIdList.Contains(_mono) Then _mono = Selector.MonoSelection
            Selector.MonoSelection = _mono
            cbChoix.SelectedValue = _mono
        End If
        lblChoix.Text = Selector.Title
    End Sub

    Private Sub MonoChoisi(ByVal sender As Object, ByVal e As EventArgs)
        If _init OrElse cbChoix.SelectedValue Is Nothing OrElse CInt(cbChoix.SelectedValue) = _mono Then Return
        _mono = CInt(cbChoix.SelectedValue)
        Selector.MonoSelection = _mono
        RaiseEvent SelectionChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub Choisir(ByVal sender As Object, ByVal e As EventArgs)
        Using frm As New Form With {.Text = Title.TrimEnd(":"c), .Size = New Size(300, 400), .StartPosition = FormStartPosition.CenterParent,
                                    .FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False}
            Dim lst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim bas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
            Dim btOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim btAnnuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
            Dim btTous As New Button With {.Text = "Tous"}
            bas.Controls.AddRange(New Control() {btAnnuler, btOK, btTous})
            frm.Controls.AddRange(New Control() {lst, bas})
            frm.AcceptButton = btOK
            frm.CancelButton = btAnnuler
            Dim dv = Selector.ElemList, choisis = Selector.SelectedElemListOfInt
            For i As Integer = 0 To dv.Count - 1
                lst.Items.Add(New ListItem(CStr(dv(i)("raison_sociale")), CInt(dv(i)("id"))), choisis.Contains(CInt(dv(i)("id"))))
            Next
            AddHandler btTous.Click, Sub()
                                         For i As Integer = 0 To lst.Items.Count - 1
                                             lst.SetItemChecked(i, True)
                                         Next
                                     End Sub
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse lst.CheckedItems.Count = 0 Then Return
            Selector.SetSelection(lst.CheckedItems.Cast(Of ListItem).Select(Function(x) x.ID))
        End Using
        lblChoix.Text = Selector.Title
        RaiseEvent SelectionChanged(Me, EventArgs.Empty)
    End Sub

End Class

''' <summary>Choix des magasins, à la place d'un contrôle de choix posé sur l'écran.</summary>
Public Class ucMagSel
    Inherits ucBaseElemSel

    ''' <summary>Reprend la place et les réglages du contrôle remplacé.</summary>
    Public Sub New(ByVal source As ucBaseElemSel)
        Selector = gMagSelector
        Name = source.Name
        Location = source.Location
        Size = source.Size
        Anchor = source.Anchor
        Dock = source.Dock
        TabIndex = source.TabIndex
        Title = source.Title
        SingleSelection = source.SingleSelection
        MonoSelectionId = source.MonoSelectionId
    End Sub

End Class
