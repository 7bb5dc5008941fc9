Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid

''' <summary>
''' Graphique en barres des séries données (une barre par série pour chaque libellé de l'axe X),
''' avec titre, légende et bulles d'aide ; s'imprime avec la grille d'où viennent les données.
''' </summary>
Public Class frmGraph
    Inherits Form

    ''' <summary>
    ''' Holds one series' labels and values, converted once in SetData; series can have different
    ''' lengths, and NbPoints takes the longest.
    ''' </summary>
    Private Class Serie
        Public Labels As String()
        Public Values As Double()
    End Class

    ''' <summary>
    ''' Bar and legend colours come from the series number modulo the five colours here, so series 0
    ''' and 5 get the same colour.
    ''' </summary>
    Private Shared ReadOnly Couleurs As Color() = {Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple}
    ''' <summary>
    ''' Kept sorted by series number; a series' position k in this order, not its number, sets its
    ''' bar offset inside each group and picks its legend text.
    ''' </summary>
    Private ReadOnly _series As New SortedDictionary(Of Integer, Serie)
    ''' <summary>
    ''' Name and per-point texts pairs, in the order they were added; point i shows the i-th text of
    ''' each pair that has one.
    ''' </summary>
    Private ReadOnly _hidden As New List(Of KeyValuePair(Of String, String()))
    Private _extX As String()
    Private _format As String = "N0"
    Private _titreX As String = "", _titreY As String = "", _titre As String = ""
    Private _legende As String()
    Private _showLegend, _rotateX As Boolean
    ''' <summary>
    ''' Minus one lets every series show the hidden texts in its tooltip.
    ''' </summary>
    Private _serieTip As Integer = -1
    Private _grid As C1FlexGrid
    Private ReadOnly pnGraph As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White}
    Private ReadOnly tip As New ToolTip
    ''' <summary>
    ''' Last tooltip text set, so that mouse moves over the same bar do not reset the tooltip.
    ''' </summary>
    Private _tipTexte As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Text = "Graphique"
        Size = New Size(900, 600)
        StartPosition = FormStartPosition.CenterParent
        Dim bas As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        Dim btFermer As New Button With {.Text = "Fermer", .DialogResult = DialogResult.Cancel}
        Dim btImprimer As New Button With {.Text = "Imprimer"}
        bas.Controls.AddRange(New Control() {btFermer, btImprimer})
        Controls.AddRange(New Control() {pnGraph, bas})
        CancelButton = btFermer
        AddHandler pnGraph.Paint, Sub(s, e) Dessiner(e.Graphics, pnGraph.ClientRectangle)
        AddHandler pnGraph.Resize, Sub() pnGraph.Invalidate()
        AddHandler pnGraph.MouseMove, AddressOf Survol
        AddHandler btImprimer.Click, Sub() Imprimer()
    End Sub

#Region "Données"
    ''' <summary>Série n° serie ; format : format .NET des valeurs ("c" montants, "p" pourcentages).</summary>
    Public Sub SetData(ByVal labels As Array, ByVal values As Array, ByVal format As String, ByVal serie As Integer)
        ' One format serves all series, so the last call that passes a format wins.
        _format = format
        SetData(labels, values, serie)
    End Sub

    Public Sub SetData(ByVal labels As Array, ByVal values As Array, ByVal serie As Integer)
        ' A call with an existing series number replaces that series; Nothing or DBNull values
        ' become 0 so a bar of zero height is drawn.
        _series(serie) = New Serie With {
            .Labels = labels.Cast(Of Object).Select(Function(x) Convert.ToString(x)).ToArray(),
            .Values = values.Cast(Of Object).Select(Function(x) If(x Is Nothing OrElse IsDBNull(x), 0.0, Convert.ToDouble(x))).ToArray()}
    End Sub

    ''' <summary>Textes montrés en bulle pour chaque point : couples (nom, textes()).</summary>
    Public Sub AddHiddenData(ByVal ParamArray nomsEtTextes() As Object)
        ' Reads the arguments two at a time; an odd last argument is skipped, e.g. five arguments
        ' give pairs (0,1) and (2,3) and ignore element 4.
        For i As Integer = 0 To nomsEtTextes.Length - 2 Step 2
            _hidden.Add(New KeyValuePair(Of String, String())(CStr(nomsEtTextes(i)), CType(nomsEtTextes(i + 1), String())))
        Next
    End Sub

    ''' <summary>Second texte sous chaque libellé de l'axe X.</summary>
    Public Sub AddExtendedXData(ByVal textes As String())
        _extX = textes
    End Sub

    ''' <summary>Seule cette série montre les textes cachés en bulle.</summary>
    Public Sub SetSerieToolTipDisplay(ByVal serie As Integer)
        _serieTip = serie
    End Sub

    Public Sub SetAxesText(ByVal titreX As String, ByVal titreY As String)
        _titreX = titreX
        _titreY = titreY
    End Sub

    Public Sub SetTitle(ByVal titre As String)
        _titre = titre
        ' The window caption keeps only the title's first line, while the whole title is drawn on
        ' the graph.
        Text = titre.Split(ControlChars.Cr, ControlChars.Lf)(0)
    End Sub

    Public Sub SetLegendText(ByVal titres As String())
        _legende = titres
    End Sub

    Public Sub ShowLegend()
        _showLegend = True
    End Sub

    ''' <summary>Libellés de l'axe X écrits à la verticale.</summary>
    Public Sub RotateAxisX()
        _rotateX = True
    End Sub

    ''' <summary>Grille imprimée après le graphique.</summary>
    Public Sub SetGrid(ByVal grid As C1FlexGrid)
        _grid = grid
    End Sub
#End Region

    ''' <summary>Montre le graphique ; avec un nom de fichier, l'enregistre en image PNG sans le montrer.</summary>
    Public Overloads Function ShowDialog(ByVal fileName As String) As DialogResult
        ' With a file name, draws onto a 1200 by 800 bitmap with the same routine as the screen,
        ' never opens the window, and returns OK.
        If String.IsNullOrEmpty(fileName) Then Return ShowDialog()
        Using bmp As New Bitmap(1200, 800)
            Using g = Graphics.FromImage(bmp)
                Dessiner(g, New Rectangle(0, 0, bmp.Width, bmp.Height))
            End Using
            bmp.Save(fileName, Imaging.ImageFormat.Png)
        End Using
        Return DialogResult.OK
    End Function

#Region "Dessin"
    Private ReadOnly Property NbPoints As Integer
        Get
            Return If(_series.Count = 0, 0, _series.Values.Max(Function(s) s.Values.Length))
        End Get
    End Property

    Private Function Libelle(ByVal i As Integer) As String
        ' Takes the label from the first series, in number order, that is long enough to have
        ' index i, then adds the extended text on a second line.
        Dim s = _series.Values.FirstOrDefault(Function(x) i < x.Labels.Length)
        Return If(s Is Nothing, "", s.Labels(i)) & If(_extX IsNot Nothing AndAlso i < _extX.Length, vbLf & _extX(i), "")
    End Function

    Private Function Fmt(ByVal v As Double) As String
        ' An empty format falls back to N0.
        Return v.ToString(If(_format = "", "N0", _format))
    End Function

    ' Zone des barres, calculée au dernier dessin (pour les bulles d'aide).
    Private _zone As RectangleF, _min, _max As Double

    Private Sub Dessiner(ByVal g As Graphics, ByVal r As Rectangle)
        ' Serves painting, PNG export and printing alike, and stores _zone, _min and _max, which
        ' Barre, Y and Survol read afterwards; tooltips follow the last drawing.
        g.Clear(Color.White)
        Using fTitre As New Font("Arial", 11.0F, FontStyle.Bold), f As New Font("Arial", 8.0F), sf As New StringFormat With {.Alignment = StringAlignment.Center}
            Dim hTitre As Single = g.MeasureString(_titre, fTitre, r.Width - 20).Height
            g.DrawString(_titre, fTitre, Brushes.Black, New RectangleF(r.X + 10, r.Y + 5, r.Width - 20, hTitre), sf)
            Dim n As Integer = NbPoints
            ' With no points only the title is drawn, and the previous _zone stays.
            If n = 0 Then Return
            Dim valeurs = _series.Values.SelectMany(Function(s) s.Values).ToList()
            ' The scale always includes zero so bars rise or fall from the zero line; if every
            ' value is equal, e.g. all 0, max becomes min + 1 to avoid dividing by zero in Y.
            _max = Math.Max(0, valeurs.Max())
            _min = Math.Min(0, valeurs.Min())
            If _max = _min Then _max = _min + 1
            ' Space kept under the axis: the widest label when labels are rotated, since they then
            ' run downward, otherwise the tallest label.
            Dim hLib As Single = Enumerable.Range(0, n).Max(Function(i) If(_rotateX, g.MeasureString(Libelle(i).Replace(vbLf, " "), f).Width, g.MeasureString(Libelle(i), f).Height))
            ' The left margin fits the widest of the six tick labels.
            Dim lY As Single = Enumerable.Range(0, 6).Max(Function(k) g.MeasureString(Fmt(_min + (_max - _min) * k / 5), f).Width)
            Dim hLeg As Single = If(_showLegend AndAlso _legende IsNot Nothing, 20, 0)
            _zone = New RectangleF(r.X + lY + 30, r.Y + hTitre + 25, r.Width - lY - 50, r.Height - hTitre - hLib - hLeg - 60)
            ' In a window too small for bars, only the title remains.
            If _zone.Width < 10 OrElse _zone.Height < 10 Then Return
            ' Axe Y, grille et titres des axes.
            For k As Integer = 0 To 5
                ' Six evenly spaced ticks: with min -50 and max 200 they are -50, 0, 50, 100, 150,
                ' 200.
                Dim v As Double = _min + (_max - _min) * k / 5
                Dim yv As Single = Y(v)
                g.DrawLine(Pens.Gainsboro, _zone.Left, yv, _zone.Right, yv)
                g.DrawString(Fmt(v), f, Brushes.Black, _zone.Left - g.MeasureString(Fmt(v), f).Width - 4, yv - 6)
            Next
            g.DrawString(_titreY, f, Brushes.Black, r.X + 5, _zone.Top - 18)
            g.DrawString(_titreX, f, Brushes.Black, _zone.Right - g.MeasureString(_titreX, f).Width, r.Bottom - hLeg - 18)
            g.DrawLine(Pens.Black, _zone.Left, _zone.Top, _zone.Left, _zone.Bottom)
            g.DrawLine(Pens.Black, _zone.Left, Y(0), _zone.Right, Y(0))
            ' Barres et libellés.
            Dim lg As Single = _zone.Width / n
            For i As Integer = 0 To n - 1
                Dim k As Integer = 0
                ' k advances for every series, even one with no value at i, so each series keeps
                ' the same slot in every group.
                For Each kv In _series
                    If i < kv.Value.Values.Length Then
                        Dim br = Barre(i, k)
                        Using b As New SolidBrush(Couleurs(kv.Key Mod Couleurs.Length))
                            g.FillRectangle(b, br)
                        End Using
                    End If
                    k += 1
                Next
                Dim x As Single = _zone.Left + lg * i + lg / 2
                If _rotateX Then
                    ' Saving and restoring the graphics state keeps the rotation from affecting
                    ' the next labels and the legend.
                    Dim etat = g.Save()
                    g.TranslateTransform(x - 6, _zone.Bottom + 4)
                    g.RotateTransform(90)
                    g.DrawString(Libelle(i).Replace(vbLf, " "), f, Brushes.Black, 0, 0)
                    g.Restore(etat)
                Else
                    g.DrawString(Libelle(i), f, Brushes.Black, New RectangleF(x - lg / 2, _zone.Bottom + 4, lg, hLib + 2), sf)
                End If
            Next
            ' Légende.
            If hLeg > 0 Then
                Dim x As Single = _zone.Left, k As Integer = 0
                For Each kv In _series
                    ' Legend texts match series by position; line breaks are removed to keep each
                    ' entry on one line.
                    Dim t As String = If(k < _legende.Length, _legende(k).Replace(vbCr, "").Replace(vbLf, " "), "")
                    Using b As New SolidBrush(Couleurs(kv.Key Mod Couleurs.Length))
                        g.FillRectangle(b, x, r.Bottom - 16, 12, 12)
                    End Using
                    g.DrawString(t, f, Brushes.Black, x + 16, r.Bottom - 16)
                    x += g.MeasureString(t, f).Width + 40
                    k += 1
                Next
            End If
        End Using
    End Sub

    Private Function Y(ByVal v As Double) As Single
        ' Maps a value linearly from _min at the bottom to _max at the top: with min 0, max 100,
        ' bottom 500 and height 400, v = 25 gives 400.
        Return CSng(_zone.Bottom - (v - _min) / (_max - _min) * _zone.Height)
    End Function

    ''' <summary>Rectangle de la barre du point i pour la k-ième série.</summary>
    Private Function Barre(ByVal i As Integer, ByVal k As Integer) As RectangleF
        ' Each point gets a slot of width lg; 10 % is left on each side and 80 % is shared by all
        ' series: lg 100 and two series give bars 40 wide starting at 10 and 50.
        Dim lg As Single = _zone.Width / NbPoints
        Dim lb As Single = lg * 0.8F / _series.Count
        ' Takes the k-th series in number order, the same order as Dessiner's loop.
        Dim v As Double = _series.Values(k).Values(i)
        Dim y0 As Single = Y(0), y1 As Single = Y(v)
        Return New RectangleF(_zone.Left + lg * i + lg * 0.1F + lb * k, Math.Min(y0, y1), lb, Math.Abs(y1 - y0))
    End Function

    ''' <summary>
    ''' Tests every bar against the mouse; the last bar that contains it sets the text, and an empty
    ''' text clears the tooltip.
    ''' </summary>
    Private Sub Survol(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim texte As String = ""
        For i As Integer = 0 To NbPoints - 1
            Dim k As Integer = 0
            For Each kv In _series
                If i < kv.Value.Values.Length AndAlso Barre(i, k).Contains(e.Location) Then
                    texte = Libelle(i).Replace(vbLf, " ") & " : " & Fmt(kv.Value.Values(i))
                    If _serieTip < 0 OrElse _serieTip = kv.Key Then
                        For Each h In _hidden
                            If i < h.Value.Length Then texte &= vbCrLf & h.Key & " : " & h.Value(i)
                        Next
                    End If
                End If
                k += 1
            Next
        Next
        If texte <> _tipTexte Then
            _tipTexte = texte
            tip.SetToolTip(pnGraph, texte)
        End If
    End Sub
#End Region

    ''' <summary>Imprime le graphique sur une page en paysage, puis la grille.</summary>
    Private Sub Imprimer()
        Using doc As New PrintDocument
            ' Uses the printer chosen for grid printing when one is named, otherwise the default
            ' printer.
            If CGridPrinter.PrinterName <> "" Then doc.PrinterSettings.PrinterName = CGridPrinter.PrinterName
            doc.DefaultPageSettings.Landscape = True
            ' The graph is drawn once inside the page margins; HasMorePages is never set, so it
            ' prints on one page.
            AddHandler doc.PrintPage, Sub(s, e) Dessiner(e.Graphics, e.MarginBounds)
            doc.Print()
        End Using
        ' The grid goes out as a separate print job after the graph, headed by the same title.
        If _grid IsNot Nothing Then
            Dim cp As New CGridPrinter With {.Landscape = True}
            cp.AddText(_titre, CGridPrinter.PrintStyleEnum.Heading2)
            cp.AddGrid(_grid)
            cp.Print()
        End If
    End Sub

End Class
