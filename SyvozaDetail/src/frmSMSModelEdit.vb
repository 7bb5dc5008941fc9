' A dialog that creates or edits one SMS template row through a LINQ to SQL data context kept for
' the form's lifetime. Callers must use ShowDialog(idModel). An id of -1 queues a new row for
' insert and disables the activation button. Any other id loads that row into the fields. Keyword
' clicks insert tags into the text, OK checks and saves the row, and each text change refreshes
' the character and SMS counts.
Imports System.Text.RegularExpressions
Imports com.esendex.sdk
Imports com.esendex.sdk.messaging
Imports System.Linq
Imports Syvoza.Detail.EFidel
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slCaisse
Imports Syvoza.slStock
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slSQL

Public Class frmSMSModelEdit
    'Déclarations
    Private Property ModelInfo As SMSModele
    ''' <summary>
    ''' The row in ModelInfo is tracked by this context, so one SubmitChanges saves the field edits
    ''' and any activation toggle together.
    ''' </summary>
    Private ReadOnly db As New dcRechFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)

    Overloads Function ShowDialog(ByVal idModel As Integer) As DialogResult
        'Si idModel est -1 alors on ajoute un model, sinon on édite le modèle en question


        If idModel = -1 Then
            ModelInfo = New SMSModele
            db.SMSModele.InsertOnSubmit(ModelInfo)
            btActivation.Enabled = False
        Else
            ModelInfo = (From x In db.SMSModele Where x.id = idModel).FirstOrDefault
            tbModelName.Text = ModelInfo.nom
            txtSMSContent.Text = ModelInfo.contenu
            ' The label names the action the button would take, so an inactive row offers
            ' "Activer".
            btActivation.Text = IIf(ModelInfo.inactif, "Activer", "Désactiver")

        End If

        'Renseigne les mots clés
        lstKeywords.ValueMember = "ID"
        lstKeywords.DisplayMember = "Value"
        lstKeywords.DataSource = defs.SMSKeywordList

        Return MyBase.ShowDialog
    End Function

    ''' <summary>
    ''' The selected keyword is wrapped in angle brackets and inserted at the caret; any selected
    ''' text is kept, not replaced.
    ''' </summary>
    Private Sub AddKeywordToContent()
        'Ajoute un mot clé dans le contenu du SMS
        txtSMSContent.Text = txtSMSContent.Text.Insert(txtSMSContent.SelectionStart, "<" & lstKeywords.Text & ">")
    End Sub

    Private Sub btActivation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btActivation.Click
        'Change l'activation
        ModelInfo.inactif = Not CBool(ModelInfo.inactif)
        btActivation.Text = IIf(CBool(ModelInfo.inactif), "Activer", "Désactiver")
    End Sub

    ''' <summary>
    ''' If the name or content is empty, setting DialogResult to None keeps the dialog open and
    ''' nothing is saved.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        'OK
        If String.IsNullOrEmpty(txtSMSContent.Text) OrElse String.IsNullOrEmpty(tbModelName.Text) Then SyvozaMessage.Show("Vous devez entrer tous les éléments du SMS", "Edition de modèle de SMS") : Me.DialogResult = Windows.Forms.DialogResult.None : Exit Sub

        ModelInfo.contenu = txtSMSContent.Text
        ModelInfo.nom = tbModelName.Text

        db.SubmitChanges()
    End Sub

    Private Sub btAddKeywork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAddKeywork.Click
        Call AddKeywordToContent()
    End Sub

    Private Sub lstKeywords_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstKeywords.DoubleClick
        Call AddKeywordToContent()
    End Sub

    Private Sub txtSMSContent_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSMSContent.TextChanged
        'Compte le nombre de caractères du SMS afin de pouvoir annoncer le nommbre de SMS envoyés
        Dim nbrChar As Integer
        Const SMS_MAX_CHARS As Integer = 160
        ' Square-bracketed segments are removed before counting, but angle-bracket keywords still
        ' count. The empty lookarounds match anywhere. For example, "Hi [x]" counts as 3
        ' characters.
        Dim newString As String = Regex.Replace(txtSMSContent.Text, "(?<=)(\[.*?\])(?=)", "")

        nbrChar = newString.Length
        lblNbrCars.Text = nbrChar.ToString
        ' Integer division plus one: 0 to 160 characters give 1 SMS, 161 give 2.
        lblNbrSMS.Text = String.Format("({0} SMS)", (nbrChar - 1) \ SMS_MAX_CHARS + 1)

    End Sub

End Class
