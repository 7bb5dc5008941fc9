' Dialog that collects the details of a new establishment, checks them and saves it to the
' database. ValidateForm is the single path for both the OK button and F8. It rejects empty
' required fields and duplicate names, inserts a FournMag row with a linked Client row, and
' publishes the new id through IdMairie. Any rejection sets DialogResult to None so the dialog
' stays open; success sets it to OK.
Imports Syvoza.slCommun
Imports Syvoza.slTools
Public Class frmMairie

    ''' <summary>
    ''' Stays -1 until a record has been saved, so callers should read IdMairie only after an OK
    ''' result.
    ''' </summary>
    Private _idMairie As Integer = -1
    Public Property IdMairie() As Integer
        Get
            Return _idMairie
        End Get
        Private Set(ByVal value As Integer)
            _idMairie = value
        End Set
    End Property

    Private Sub ValidateForm()
        Dim controls As New List(Of Control) _
        (New Control() {Me.tbNom, Me.tbAdresse, Me.tbCodePostal, Me.tbContactMairie, Me.tbTelOne, Me.tbVille})

        For Each controlCur As Control In controls
            ' Whitespace-only text counts as empty; tbAdresse2 is not in the list, so it is
            ' optional.
            If controlCur.Text.Trim.Length = 0 Then
                SyvozaMessage.Show("Tous les champs sont obligatoires", "Erreur de saisie")
                controlCur.Select()
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Next

        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Exact comparison on the untrimmed name, against rows of every type, not just type 3.
            Dim mairie = dc.FournMags.FirstOrDefault(Function(f) f.raison_sociale = tbNom.Text)
            If mairie IsNot Nothing Then
                SyvozaMessage.Show("Cette établissement existe déjà. Vous pouvez le sélectionner dans la liste", "Erreur de saisie")
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' Only the entered fields are set; every pricing and transport field is zeroed.
            mairie = New FournMag _
                            With {.raison_sociale = tbNom.Text _
                                  , .type = 3 _
                                  , .adresse = tbAdresse.Text _
                                  , .adresse2 = tbAdresse2.Text _
                                  , .code_postal = tbCodePostal.Text _
                                  , .ville = tbVille.Text _
                                  , .telephone1 = tbTelOne.Text _
                                  , .responsable = tbContactMairie.Text _
                                  , .type_arrondi = 0 _
                                  , .formule_arrondi = 0 _
                                  , .unite_arrondi = 0 _
                                  , .marge = 0 _
                                  , .remise = 0 _
                                  , .taxe_parafiscale = 0 _
                                  , .codeRevente = 0 _
                                  , .pEscompte = 0 _
                                  , .typeTVA = 0 _
                                  , .transportMontant = 0 _
                                  , .transportPTotal = 0 _
                                  , .transportMontantPiece = 0 _
                                  , .transportTVA = 0 _
                                  , .tauxChange = 0 _
                                  , .idMentionFacture = 0}
            dc.FournMags.InsertOnSubmit(mairie)
            ' The Client is linked through the association, so one SubmitChanges stores both rows
            ' together.
            dc.Clients.InsertOnSubmit(New Client With {.FournMag = mairie})
            dc.SubmitChanges()

            ' The database assigns the id only during SubmitChanges, so it is read afterwards.
            IdMairie = mairie.id
        End Using

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmMairie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then

            ' Enter acts as Tab only between the address and phone fields; elsewhere the key
            ' passes through unchanged.
            If (Me.ActiveControl.TabIndex >= Me.tbAdresse.TabIndex AndAlso Me.ActiveControl.TabIndex <= Me.tbTelOne.TabIndex) Then
                SendKeys.Send(vbTab)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub frmMairie_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            ' Moving focus first makes the field being left raise its Validated event, so a
            ' freshly typed postal code fills the city before the checks run.
            Me.ActiveControl = Me.btOK
            Me.ValidateForm()
            e.Handled = True
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub tbCodePostal_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCodePostal.Validated
        ' Overwrites whatever city was typed each time focus leaves the postal code.
        tbVille.Text = Utils.GetCity((Me.tbCodePostal.Text))
    End Sub
End Class
