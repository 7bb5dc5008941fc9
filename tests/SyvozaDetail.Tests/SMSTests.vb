Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Xunit
Imports Syvoza.slCommun
Imports Syvoza.slTools

''' <summary>
''' Le menu SMS de la fenêtre principale : modèles (frmSMSModelList, frmSMSModelEdit), envoi
''' enregistré, liste des envois (frmSMSBatchList), sur des modèles que le test crée.
''' </summary>
Public Class SMSTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with SMSCode "TEST", even
    ''' after ChampsVidesEtCompteAbsent clears it.
    ''' </summary>
    Public Sub New()
        Global.Syvoza.Detail.My.MySettings.Default("SMSCode") = "TEST"
    End Sub

    Private Shared Function Modeles(l As Form) As List(Of String)
        ' Reads the Value of each ListItem, which the tests compare with model names.
        Return Ctl(Of ListBox)(l, "lstSMSModel").Items.Cast(Of ListItem)().Select(Function(i) i.Value).ToList()
    End Function

    <Fact>
    Public Sub ModeleEnregistreListeEtDesactive()
        Dim nom = "Modèle " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim listes As New List(Of List(Of String))
        Quand(Of frmSMSModelList)(
            Sub(l)
                ' Armed inside the list handler, before btAddSMSModel opens the edit screen. The
                ' click returns only when that screen closes.
                Quand(Of frmSMSModelEdit)(Sub(e)
                                              Ctl(Of TextBox)(e, "tbModelName").Text = nom
                                              Ctl(Of TextBox)(e, "txtSMSContent").Text = "Bonjour <PRENOM> [fin]"
                                              ' This content is expected to count as a single SMS.
                                              Assert.Equal("(1 SMS)", Ctl(Of Label)(e, "lblNbrSMS").Text)
                                              Clic(e, "btOK")
                                          End Sub)
                Clic(l, "btAddSMSModel")
                ' The snapshots are taken in this order: index 0 after the add, 1 after
                ' deactivation, 2 with inactive models shown.
                listes.Add(Modeles(l))
                ' Selecting the model loads its content into the list screen's txtSMSContent.
                Ctl(Of ListBox)(l, "lstSMSModel").SelectedIndex = Modeles(l).IndexOf(nom)
                Assert.Equal("Bonjour <PRENOM> [fin]", Ctl(Of TextBox)(l, "txtSMSContent").Text)
                Quand(Of frmSMSModelEdit)(Sub(e)
                                              ' The database check at the end shows that this
                                              ' leaves the model inactive.
                                              Clic(e, "btActivation")
                                              Clic(e, "btOK")
                                          End Sub)
                Clic(l, "btEditSMSModel")
                listes.Add(Modeles(l))
                Ctl(Of CheckBox)(l, "chkDisplayInactive").Checked = True
                listes.Add(Modeles(l))
                ' Closing the list lets Menu return.
                Clic(l, "btCancel")
            End Sub)
        Menu("mnuSMSEnvoi")

        Assert.Contains(nom, listes(0))
        Assert.DoesNotContain(nom, listes(1))
        Assert.Contains(nom, listes(2))
        ' Exec returns the bit column as a Boolean.
        Assert.Equal(True, Exec("SELECT inactif FROM dbo.SMSModele WHERE nom = @p0", nom))
    End Sub

    <Fact>
    Public Sub EnvoiEnregistrePuisListeSurSaPeriode()
        Dim u = Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The model is inserted directly as active, and its id is used to select it by
        ' SelectedValue.
        Dim idModele = CInt(Exec("INSERT INTO dbo.SMSModele (nom, contenu, inactif) VALUES (@p0, 'Promo', @p1); SELECT CAST(SCOPE_IDENTITY() AS int)", "Promo " & u, False))
        Dim jour = Today.AddDays(40)
        Quand(Of frmSMSModelList)(Sub(l)
                                      Ctl(Of ListBox)(l, "lstSMSModel").SelectedValue = idModele
                                      Ctl(Of TextBox)(l, "tbBatchName").Text = "Envoi " & u
                                      Ctl(Of CheckBox)(l, "chkDelaySend").Checked = True
                                      Ctl(Of DateTimePicker)(l, "dtpDate").Value = jour
                                      ' The date comes from dtpDate and the time from dtpTime, so
                                      ' the saved dateEnvoi is expected to be jour at 10:30.
                                      Ctl(Of DateTimePicker)(l, "dtpTime").Value = jour.AddHours(10.5)
                                      Clic(l, "btSend")
                                  End Sub)
        Menu("mnuSMSEnvoi")
        Assert.Equal(jour.AddHours(10.5), Exec("SELECT dateEnvoi FROM dbo.SMSBatch WHERE nom = @p0 AND idModele = @p1", "Envoi " & u, idModele))

        Dim lignes As New List(Of List(Of String))
        Quand(Of frmSMSBatchList)(Sub(f)
                                      ' Le jour d'envoi en fin de période, puis une période qui commence le lendemain.
                                      For Each d In {jour.AddDays(-3), jour.AddDays(1)}
                                          ' With jour - 3 the range is jour - 3 to jour, so the
                                          ' send day is its last day. With jour + 1 the range is
                                          ' jour + 1 to jour + 4, which excludes it.
                                          Ctl(Of ucDateRange)(f, "ucSendDate").InitValues(d, d.AddDays(3))
                                          Clic(f, "btSearch")
                                          Dim g = Ctl(Of C1FlexGrid)(f, "fgResult")
                                          ' Each data row, from Rows.Fixed to the end, becomes its
                                          ' first four displayed cells joined by "|".
                                          lignes.Add(Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed).
                                              Select(Function(r) String.Join("|", Enumerable.Range(0, 4).Select(Function(c) g.GetDataDisplay(r, c)))).ToList())
                                      Next
                                  End Sub)
        Menu("mnuSMSEnvois")
        ' Expected cells: batch name, model name, today as the creation date, and the send date at
        ' 10:30.
        Assert.Contains($"Envoi {u}|Promo {u}|{Today:dd/MM/yyyy}|{jour:dd/MM/yyyy} 10:30", lignes(0))
        Assert.DoesNotContain(lignes(1), Function(l) l.StartsWith("Envoi " & u))
    End Sub

    <Fact>
    Public Sub ChampsVidesEtCompteAbsent()
        Dim u = Guid.NewGuid().ToString("N").Substring(0, 8)
        Exec("INSERT INTO dbo.SMSModele (nom, contenu, inactif) VALUES (@p0, 'Promo', @p1)", "Vide " & u, False)
        ' Counted before the screen opens; an unchanged count proves the model without content was
        ' not saved.
        Dim nbModeles = Exec("SELECT COUNT(*) FROM dbo.SMSModele")
        Quand(Of frmSMSModelList)(
            Sub(l)
                Quand(Of frmSMSModelEdit)(Sub(e)
                                              Ctl(Of TextBox)(e, "tbModelName").Text = "Sans contenu " & u
                                              Clic(e, "btOK")
                                              ' OK with empty content leaves the edit screen open
                                              ' and shows the first message.
                                              Assert.True(e.Visible)
                                          End Sub)
                Clic(l, "btAddSMSModel")
                Ctl(Of TextBox)(l, "tbBatchName").Text = ""
                ' An empty batch name shows the second message and leaves the list open.
                Clic(l, "btSend")
                Assert.Equal(DialogResult.None, l.DialogResult)
            End Sub)
        Menu("mnuSMSEnvoi")
        Assert.Equal({"Vous devez entrer tous les éléments du SMS", "Vous devez entrer un nom pour l'envoi"}, Messages)
        Assert.Equal(nbModeles, Exec("SELECT COUNT(*) FROM dbo.SMSModele"))
        ' No batch may have been written with an empty name.
        Assert.Null(Exec("SELECT id FROM dbo.SMSBatch WHERE nom = ''"))

        ' Sans code de compte, l'envoi est refusé.
        Global.Syvoza.Detail.My.MySettings.Default("SMSCode") = ""
        Dim etat As String = Nothing
        ' Records lblNoAccount visibility and btSend enablement while SMSCode is empty.
        Quand(Of frmSMSModelList)(Sub(l) etat = $"{Ctl(Of Label)(l, "lblNoAccount").Visible} {Ctl(Of Button)(l, "btSend").Enabled}")
        Menu("mnuSMSEnvoi")
        Assert.Equal("True False", etat)
    End Sub

End Class
