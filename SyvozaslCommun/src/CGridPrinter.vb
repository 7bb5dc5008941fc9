Imports System.Drawing.Printing
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid

''' <summary>
''' Document imprimé d'un écran : lignes de texte, tables d'en-tête (RenderTable) et grilles, mis
''' en pages par le document d'aperçu C1 ; s'imprime sur l'imprimante choisie ou s'affiche en aperçu.
''' </summary>
Public Class CGridPrinter

    ''' <summary>Style d'un texte imprimé. Les écrits d'un même style partagent sa valeur.</summary>
    Public Enum PrintStyleEnum
        Normal = 0
        Line = 0
        Small = 1
        TSHHMagasin = 1
        Heading2 = 2
        pseDocTitle = 3
        textTitle = 3
        HeaderCenterTitle = 4
    End Enum

    ''' <summary>Place d'une grille : à la suite de ce qui précède, alignée en haut.</summary>
    Public Enum PrintGridPosition
        pgpTop = 0
    End Enum

    ''' <summary>Imprimante choisie (ucPrinterList.SetPrinter) ; vide : celle par défaut.</summary>
    Public Shared Property PrinterName As String = ""

    Private _suite As RenderText

    ''' <summary>Document en cours.</summary>
    Public ReadOnly Property Document As New C1PrintDocument

    ''' <summary>Impression en paysage.</summary>
    Public Property Landscape As Boolean

    ''' <summary>Donne à un style d'impression sa police et son alignement.</summary>
    Public Shared Sub ApplyStyle(ByVal st As Style, ByVal style As PrintStyleEnum)
        Select Case style
            Case PrintStyleEnum.Small
                st.Font = New Font("Arial", 8.0F)
            Case PrintStyleEnum.Heading2
                st.Font = New Font("Arial", 10.0F, FontStyle.Bold)
            Case PrintStyleEnum.pseDocTitle
                st.Font = New Font("Arial", 12.0F, FontStyle.Bold)
            Case PrintStyleEnum.HeaderCenterTitle
                st.Font = New Font("Arial", 14.0F, FontStyle.Bold)
                st.TextAlignHorz = AlignHorzEnum.Center
            Case Else
                st.Font = New Font("Arial", 9.0F)
        End Select
    End Sub

#Region "Contenu"
    ''' <summary>
    ''' Ajoute une ligne de texte ; avec newLine à False, le texte suivant continue la même ligne.
    ''' </summary>
    Public Sub AddText(ByVal text As String, Optional ByVal style As PrintStyleEnum = PrintStyleEnum.Normal, Optional ByVal newLine As Boolean = True)
        If _suite IsNot Nothing Then
            _suite.Text &= "   " & text
        Else
            _suite = New RenderText(text)
            ApplyStyle(_suite.Style, style)
            Document.Body.Children.Add(_suite)
        End If
        If newLine Then _suite = Nothing
    End Sub

    Public Sub AddText(ByVal text As String, ByVal newLine As Boolean)
        AddText(text, PrintStyleEnum.Normal, newLine)
    End Sub

    ''' <summary>Ajoute des lignes vides.</summary>
    Public Sub NewLine(Optional ByVal count As Integer = 1)
        _suite = Nothing
        For i As Integer = 1 To count
            Dim t As New RenderText(" ")
            ApplyStyle(t.Style, PrintStyleEnum.Normal)
            Document.Body.Children.Add(t)
        Next
    End Sub

    ''' <summary>Nouvelle table d'en-tête (une colonne) ; AddElement la met au document.</summary>
    Public Function PrepareHeaderTable() As RenderTable
        Dim t As New RenderTable
        ApplyStyle(t.Style, PrintStyleEnum.Normal)
        t.Cols.Count = 1
        Return t
    End Function

    ''' <summary>Écrit une cellule de table dans un style ; spanCols : sur toutes les colonnes.</summary>
    Public Sub AddTableText(ByVal table As RenderTable, ByVal row As Integer, ByVal col As Integer, ByVal text As String, ByVal style As PrintStyleEnum, ByVal spanCols As Boolean)
        Dim cell = table.Cells(row, col)
        cell.Text = text
        ApplyStyle(cell.Style, style)
        If spanCols Then cell.SpanCols = Math.Max(1, table.Cols.Count - col)
    End Sub

    Public Sub AddElement(ByVal element As RenderObject)
        _suite = Nothing
        Document.Body.Children.Add(element)
    End Sub

    ''' <summary>
    ''' Ajoute la grille telle qu'affichée à cet instant (textes des lignes et colonnes visibles,
    ''' en-têtes en gras) : la grille peut ensuite être vidée et remplie à nouveau pour la suite.
    ''' </summary>
    Public Sub AddGrid(ByVal grid As C1FlexGrid, Optional ByVal position As PrintGridPosition = PrintGridPosition.pgpTop)
        Dim t As New RenderTable, r As Integer = 0
        ApplyStyle(t.Style, PrintStyleEnum.Small)
        For i As Integer = 0 To grid.Rows.Count - 1
            If Not grid.Rows(i).IsVisible Then Continue For
            Dim c As Integer = 0
            For j As Integer = 0 To grid.Cols.Count - 1
                If Not grid.Cols(j).Visible Then Continue For
                t.Cells(r, c).Text = grid.GetDataDisplay(i, j)
                c += 1
            Next
            If i < grid.Rows.Fixed Then t.Rows(r).Style.Font = New Font("Arial", 8.0F, FontStyle.Bold)
            r += 1
        Next
        AddElement(t)
    End Sub

    ''' <summary>Vide le document.</summary>
    Public Sub Clear()
        _suite = Nothing
        Document.Body.Children.Clear()
    End Sub
#End Region

    ''' <summary>Imprime le document, ou l'affiche en aperçu.</summary>
    Public Sub Print(Optional ByVal preview As Boolean = False)
        If PrinterName <> "" Then Document.PrinterSettings.PrinterName = PrinterName
        Document.DefaultPageSettings.Landscape = Landscape
        If preview Then
            Using dlg As New PrintPreviewDialog With {.Document = Document, .WindowState = FormWindowState.Maximized}
                dlg.ShowDialog()
            End Using
        Else
            Document.Print()
        End If
    End Sub

End Class

''' <summary>Choix de l'imprimante parmi celles installées.</summary>
Public Class ucPrinterList
    Inherits UserControl

    Private ReadOnly cbPrinter As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Fill}

    Public Sub New()
        Size = New Size(220, 21)
        Controls.Add(cbPrinter)
        For Each p As String In PrinterSettings.InstalledPrinters
            cbPrinter.Items.Add(p)
        Next
        Dim courante As String = If(CGridPrinter.PrinterName <> "", CGridPrinter.PrinterName, New PrinterSettings().PrinterName)
        If cbPrinter.Items.Contains(courante) Then cbPrinter.SelectedItem = courante
    End Sub

    ''' <summary>Prend l'imprimante affichée pour les impressions qui suivent.</summary>
    Public Sub SetPrinter()
        If cbPrinter.SelectedItem IsNot Nothing Then CGridPrinter.PrinterName = CStr(cbPrinter.SelectedItem)
    End Sub
End Class

''' <summary>Choix de l'orientation d'impression.</summary>
Public Class ucOrientation
    Inherits UserControl

    Private ReadOnly rbPortrait As New RadioButton With {.Text = "Portrait", .Size = New Size(86, 22), .Location = New Point(0, 0), .Checked = True}
    Private ReadOnly rbPaysage As New RadioButton With {.Text = "Paysage", .Size = New Size(86, 22), .Location = New Point(90, 0)}

    Public Sub New()
        Size = New Size(180, 22)
        Controls.AddRange(New Control() {rbPortrait, rbPaysage})
    End Sub

    ''' <summary>Orientation choisie (valeur de defs.EPrintMode).</summary>
    Public Property Orientation As EPrintMode
        Get
            Return If(rbPaysage.Checked, EPrintMode.Paysage, EPrintMode.Portrait)
        End Get
        Set(ByVal value As EPrintMode)
            rbPaysage.Checked = value = EPrintMode.Paysage
            rbPortrait.Checked = Not rbPaysage.Checked
        End Set
    End Property
End Class

''' <summary>Liste déroulante C1 qui complète la saisie avec la première entrée commençant par le texte tapé.</summary>
Public Class cComboAutoComplete
    Inherits C1.Win.C1List.C1Combo

    Public Sub New()
        MyBase.New()
        AutoCompleteMode = AutoCompleteMode.SuggestAppend
        AutoCompleteSource = AutoCompleteSource.ListItems
    End Sub

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        container?.Add(Me)
    End Sub
End Class
