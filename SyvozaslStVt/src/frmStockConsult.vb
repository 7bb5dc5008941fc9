Imports C1.Win.C1FlexGrid

Namespace Global.Syvoza.slStock

    ''' <summary>
    ''' Stock d'un modèle, ou de ses articles d'une couleur, taille, longueur (SetModelData), dans
    ''' chaque magasin : ceux du poste (ShowDialog(True)) ou ceux de la sélection de l'utilisateur.
    ''' OK rend DialogResult.OK : l'appelant relit alors ses données (frmStockStatV relance sa recherche).
    ''' </summary>
    Public Class frmStockConsult
        Inherits Form

        Private ReadOnly lblModele As New Label With {.UseMnemonic = False, .Dock = DockStyle.Top, .Height = 26, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly fgStock As New C1FlexGrid With {.Dock = DockStyle.Fill, .AllowEditing = False}
        Private ReadOnly btFermer As New Button With {.Text = "Fermer", .DialogResult = DialogResult.Cancel, .Size = New Size(90, 26)}
        Private ReadOnly btOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Size = New Size(90, 26)}
        ''' <summary>
        ''' Filters set by SetModelData and read by Charge; a negative value, -1 by default, leaves
        ''' that field unfiltered.
        ''' </summary>
        Private idMod, idCoul, idTail, idLong As Integer
        Private idArt As Long

        Public Sub New()
            Text = "Stock par magasin"
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(720, 400)
            lblModele.Font = New Font(Font, FontStyle.Bold)
            Dim bas As New Panel With {.Dock = DockStyle.Bottom, .Height = 36}
            btFermer.Anchor = AnchorStyles.Right Or AnchorStyles.Top
            ' The location is computed against the panel's width before docking; the Right anchor
            ' then keeps this 8-pixel gap to the right edge once the panel is stretched across the
            ' form.
            btFermer.Location = New Point(bas.Width - btFermer.Width - 8, 5)
            btOK.Anchor = btFermer.Anchor
            btOK.Location = New Point(btFermer.Left - btOK.Width - 6, 5)
            bas.Controls.Add(btFermer)
            bas.Controls.Add(btOK)
            ' The Fill grid is added before the docked panel and label, so WinForms docks it last
            ' and it takes only the space they leave.
            Controls.Add(fgStock)
            Controls.Add(bas)
            Controls.Add(lblModele)
            ' Escape closes with Cancel and Enter with OK, through the buttons' DialogResult
            ' values.
            CancelButton = btFermer
            AcceptButton = btOK
        End Sub

        ''' <summary>-1 : toutes les couleurs, tailles, longueurs ; idArt > 0 : cet article seul.</summary>
        Public Sub SetModelData(ByVal idMod As Integer, Optional ByVal idArt As Long = -1, Optional ByVal idCoul As Integer = -1,
                                Optional ByVal idTail As Integer = -1, Optional ByVal idLong As Integer = -1)
            Me.idMod = idMod : Me.idArt = idArt : Me.idCoul = idCoul : Me.idTail = idTail : Me.idLong = idLong
        End Sub

        ''' <summary>
        ''' Loads the grid before the modal loop starts, so SetModelData must be called first;
        ''' otherwise idMod stays 0 and the queries look up model 0.
        ''' </summary>
        Public Overloads Function ShowDialog(ByVal tousMagasins As Boolean) As DialogResult
            Charge(tousMagasins)
            Return MyBase.ShowDialog()
        End Function

        Private Sub Charge(ByVal tousMagasins As Boolean)
            Dim m = Syvoza.slStVt.StVtDb.Table("SELECT nom, reference, fourn FROM dbo.stvtmodele WHERE id = @p0", idMod)
            ' When no model row is found the label keeps its previous text.
            If m.Rows.Count > 0 Then lblModele.Text = "Modèle : " & m.Rows(0)("nom").ToString() & "  " & m.Rows(0)("reference").ToString() & "    Fournisseur : " & m.Rows(0)("fourn").ToString()

            ' Parameters are kept in placeholder order: each new placeholder is numbered with
            ' valeurs.Count before its value is added, so @pN always names element N.
            Dim valeurs As New List(Of Object) From {idMod}
            Dim sql = "SELECT nommag, couleur, taille, longueur, idart, codeb_ean, qtt, pv FROM dbo.stvtstockmag WHERE idmod = @p0"
            ' Each filter with a value of zero or more adds a clause; e.g. only idCoul = 3 gives
            ' "idmod = @p0 AND idcoul = @p1", and the store clause then uses @p2.
            For Each c In {New KeyValuePair(Of String, Long)("idart", idArt), New KeyValuePair(Of String, Long)("idcoul", idCoul),
                           New KeyValuePair(Of String, Long)("idtail", idTail), New KeyValuePair(Of String, Long)("idlong", idLong)}
                If c.Value >= 0 Then sql &= " AND " & c.Key & " = @p" & valeurs.Count : valeurs.Add(c.Value)
            Next
            ' True restricts to the stores linked to the current workstation in magview; False
            ' restricts to the current user's rows in filtermag.
            If tousMagasins Then
                sql &= " AND idmag IN (SELECT idmag FROM dbo.magview WHERE idposte = @p" & valeurs.Count & ")"
                valeurs.Add(CInt(Syvoza.slBase.defs.MyPoste.PosteId))
            Else
                sql &= " AND idmag IN (SELECT id FROM dbo.filtermag WHERE uid = @p" & valeurs.Count & ")"
                valeurs.Add(CInt(gDBConfigMgr.userId))
            End If
            Dim t = Syvoza.slStVt.StVtDb.Table(sql & " ORDER BY nommag, couleur, taille, longueur", valeurs.ToArray())

            ' Rows are copied by position, so the SELECT column order must follow these titles:
            ' idart fills "Code B.", qtt column 6 and pv column 7.
            Dim titres = {"Magasin", "Couleur", "Taille", "Longueur", "Code B.", "EAN", "Stock", "P.V."}
            ' Resetting to the header row alone drops the rows of any earlier load.
            fgStock.Rows.Count = 1
            fgStock.Rows.Fixed = 1
            fgStock.Cols.Count = titres.Length
            For c As Integer = 0 To titres.Length - 1
                fgStock.Cols(c).Caption = titres(c)
            Next
            fgStock.Cols(6).Format = "#,##0.##"
            fgStock.Cols(7).Format = "#,##0.00"
            Dim total As Decimal = 0
            For Each r As DataRow In t.Rows
                Dim g = fgStock.Rows.Add()
                For c As Integer = 0 To titres.Length - 1
                    g(c) = r(c)
                Next
                ' The sum feeds the Total row under the Stock column.
                total += CDec(r("qtt"))
            Next
            ' Added after the data rows, so it stays below the order the query gave.
            Dim tr = fgStock.Rows.Add()
            tr(0) = "Total"
            tr(6) = total
            tr.Style = fgStock.Styles.Add("Total")
            tr.Style.Font = New Font(fgStock.Font, FontStyle.Bold)
            tr.Style.BackColor = Color.LightSteelBlue
            fgStock.AutoSizeCols()
        End Sub

    End Class

End Namespace
