' Records a mairie voucher: the form lists FournMag rows of type 3 in a combo box and collects a
' voucher number, an amount and client details. Validation then writes an AvAc row and a BonMairie
' row that points back to it. ShowDialog fills the combo before the form opens. F8 and the OK
' button both go through ValidateForm, which sets DialogResult to OK only after both rows are
' saved.
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect.defs
Imports System.Windows.Forms
Imports Syvoza.slCaisse
Imports Syvoza.slTools

Public Class frmBonMairie

    ''' <summary>
    ''' Overloads shadows the base method, so this version runs only when called through a
    ''' frmBonMairie reference.
    ''' </summary>
    Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.mairie_32)
        RefreshMairies()
        Return MyBase.ShowDialog
    End Function

    Private Sub RefreshMairies()
        Using cx As New dcCaisseDataContext(gDBConfigMgr.cxString)
            Dim query = From m In cx.FournMags _
                       Where m.type = 3 _
                       Select New With {m.id, m.raison_sociale}
            ' These members name the anonymous type's properties, so they are set before
            ' DataSource binds the query.
            cbMairie.DisplayMember = "raison_sociale"
            cbMairie.ValueMember = "id"
            cbMairie.DataSource = query
            cbMairie.RefreshCols()
        End Using
    End Sub

    Private Sub ValidateForm()
        ' Direct children of the form and of GroupBox2 are scanned, so tbMontant, tbNumBon,
        ' tbNomClient and tbTelClient are all checked here.
        For Each ctl As Control In Controls.Cast(Of Control)().Concat(GroupBox2.Controls.Cast(Of Control)())
            ' The first blank "tb" field stops validation and takes focus, and nothing is written.
            If ctl.Name.StartsWith("tb") Then
                If ctl.Text.Trim.Length = 0 Then
                    SyvozaMessage.Show("Tous les champs sont obligatoires", "Erreur de saisie")
                    ctl.Select()
                    Exit Sub
                End If
            End If
        Next
        ' SelectedIndex is -1 when no mairie is chosen.
        If cbMairie.SelectedIndex < 0 Then
            SyvozaMessage.Show("Tous les champs sont obligatoires", "Erreur de saisie")
            cbMairie.Select()
            Exit Sub
        End If
        Using cx As New dcCaisseDataContext(gDBConfigMgr.cxString)

            ' First throws if the selected id is no longer in the table.
            Dim mairie As FournMag = cx.FournMags.First(Function(f) f.id = CInt(cbMairie.SelectedValue))
            Dim av As New AvAc
            av.idMag = MyPoste.IdMag
            av.montant = CDec(tbMontant.Value)
            av.client = tbNumBon.Text
            av.dateAvAc = Now.Date
            av.idTicket = 0
            av.idArt = -1
            ' Len of Nothing is 0, so a null adresse2 also drops its line. The Contact line ends
            ' with two line breaks, which puts a blank line before the client part.
            av.obs = String.Format("Bon : {0}{1}", tbNumBon.Text, vbCrLf) & _
                     String.Format("Montant initial:{0}{1}", tbMontant.Text, vbCrLf) & _
                     String.Format("Adresse: {0}{1}", mairie.adresse, vbCrLf) & _
                     If(Len(mairie.adresse2) <> 0, String.Format("         {0}{1}", mairie.adresse2, vbCrLf), "") & _
                     String.Format("Code P: {0}{1}", mairie.code_postal, vbCrLf) & _
                     String.Format("Ville: {0}{1}", mairie.ville, vbCrLf) & _
                     String.Format("Téléphone: {0}{1}", mairie.telephone1, vbCrLf) & _
                     String.Format("Contact: {0}{1}{2}", mairie.responsable, vbCrLf, vbCrLf) & _
                     String.Format("Client: {0}{1}", tbNomClient.Text, vbCrLf) & _
                     String.Format("Téléphone: {0}{1}", tbTelClient.Text, vbCrLf)
            av.isBonMairie = True
            cx.AvAcs.InsertOnSubmit(av)
            ' The AvAc is submitted on its own before the BonMairie is built, because bm.avoirs is
            ' made from av.id.
            cx.SubmitChanges()

            Dim bm As New BonMairie
            bm.idMag = MyPoste.IdMag
            bm.numero = tbNumBon.Text
            bm.montantInitial = CDec(tbMontant.Value)
            ' A new voucher starts with its whole amount remaining and nothing invoiced.
            bm.montantRestant = CDec(tbMontant.Value)
            bm.montantFacture = 0
            bm.IdClientMairie = mairie.id
            bm.nomClient = tbNomClient.Text
            bm.telClient = tbTelClient.Text
            bm.dateSaisie = Now.Date
            ' AvAc ids are wrapped in underscores, so id 42 is stored as "_42_".
            bm.avoirs = String.Format("_{0}_", av.id)
            cx.BonMairies.InsertOnSubmit(bm)
            cx.SubmitChanges()
        End Using
        Defs.caisseDataMgr.RefreshDataFromDB()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub frmBonMairie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If CStr(e.KeyChar) = ControlChars.Cr Then
            ' Enter acts as Tab only for controls whose TabIndex lies from tbNumBon to tbTelClient
            ' inclusive, so it depends on the tab order.
            If Me.ActiveControl.TabIndex >= Me.tbNumBon.TabIndex AndAlso Me.ActiveControl.TabIndex <= Me.tbTelClient.TabIndex Then
                SendKeys.Send(ControlChars.Tab)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub frmBonMairie_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F8 Then
            ' Moving focus to btOK first makes the edited field lose focus before ValidateForm
            ' reads the values.
            Me.ActiveControl = btOK
            ValidateForm()
            e.Handled = True
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub btNewMairie_Click(sender As Object, e As EventArgs) Handles btNewMairie.Click
        Using frm As New frmMairie
            ' A newly created mairie is reloaded into the list and selected by its id.
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                RefreshMairies()
                cbMairie.SelectedValue = frm.IdMairie
            End If
        End Using
    End Sub
End Class
