Imports System.Windows.Forms
Imports Xunit
Imports Syvoza.slCaisse.defs

''' <summary>
''' Le menu Bons de mairie de la caisse : une mairie créée comme client (frmMairie), un bon de
''' mairie enregistré avec son avoir (frmBonMairie) pour le magasin du poste 1.
''' </summary>
Public Class BonMairieTests

    ''' <summary>
    ''' Gives the prefix, a space and eight hex digits of a new GUID, such as "Mairie 3f2a9c1b".
    ''' Rows from earlier runs therefore never match this test's rows.
    ''' </summary>
    Private Shared Function Unique(prefixe As String) As String
        Return prefixe & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' Takes name and value pairs: champs(i) is a control name and champs(i + 1) its text. An odd
    ''' count runs past the end of the array.
    ''' </summary>
    Private Shared Sub Saisir(f As Form, ParamArray champs() As String)
        For i = 0 To champs.Length - 1 Step 2
            Ctl(Of Control)(f, champs(i)).Text = champs(i + 1)
        Next
    End Sub

    <Fact>
    Public Sub MairieCreeCommeClient()
        Dim nom = Unique("Mairie"), id As Integer
        ' Quand is armed before Menu opens the screen. Menu returns only once the screen is
        ' closed, so id is set before the assertions run.
        Quand(Of frmMairie)(Sub(f)
                                Saisir(f, "tbNom", nom, "tbAdresse", "1 place de la Mairie", "tbCodePostal", "69001",
                                       "tbVille", "Lyon", "tbContactMairie", "M. Martin", "tbTelOne", "0400000000")
                                Clic(f, "btOK")
                                id = f.IdMairie
                            End Sub)
        Menu("mnuMairie")
        ' All the stored columns are compared as one joined string. The type column must hold 3.
        Assert.Equal($"3|{nom}|1 place de la Mairie|69001|Lyon|M. Martin|0400000000",
                     Exec("SELECT CAST(type AS varchar(2)) + '|' + raison_sociale + '|' + adresse + '|' + code_postal + '|' + ville + '|' + responsable + '|' + telephone1 FROM dbo.FournMag WHERE id = @p0", id))
        ' The same id must also exist in dbo.Client.
        Assert.Equal(id, Exec("SELECT id FROM dbo.Client WHERE id = @p0", id))
    End Sub

    <Fact>
    Public Sub BonEnregistreAvecSonAvoir()
        Dim mairie = Unique("Mairie"), num = Unique("B")
        ' The mairie is inserted directly, and SCOPE_IDENTITY returns its id so it can be chosen
        ' in cbMairie.
        Dim idMairie = CInt(Exec("INSERT INTO dbo.FournMag (type, raison_sociale, adresse, code_postal, ville, telephone1, responsable) VALUES (3, @p0, 'Rue Haute', '38000', 'Grenoble', '0476', 'Mme Roy'); SELECT CAST(SCOPE_IDENTITY() AS int)", mairie))
        Quand(Of frmBonMairie)(Sub(f)
                                   Ctl(Of ComboBox)(f, "cbMairie").SelectedValue = idMairie
                                   Saisir(f, "tbNumBon", num, "tbNomClient", "Dupont", "tbTelClient", "0601")
                                   ' The amount goes through the C1TextBox Value, not through its
                                   ' Text.
                                   Ctl(Of C1.Win.C1Input.C1TextBox)(f, "tbMontant").Value = 150.5D
                                   Clic(f, "btOK")
                               End Sub)
        Menu("mnuBonMairie")

        ' Finds the avoir by the bon number kept in client, for store 1, with idTicket 0 and idArt
        ' -1.
        Dim idAv = CInt(Exec("SELECT id FROM dbo.AvAc WHERE client = @p0 AND idMag = 1 AND montant = 150.5 AND isBonMairie = 1 AND idTicket = 0 AND idArt = -1", num))
        Dim obs = CStr(Exec("SELECT obs FROM dbo.AvAc WHERE id = @p0", idAv))
        Assert.Contains("Bon : " & num, obs)
        Assert.Contains("Ville: Grenoble", obs)
        Assert.Contains("Client: Dupont", obs)
        ' avoirs is expected to hold the avoir id between underscores: idAv 42 gives "_42_".
        ' Amounts are expected with two decimals, so 150.5 gives "150.50".
        Assert.Equal($"150.50|150.50|0.00|{idMairie}|Dupont|0601|_{idAv}_",
                     Exec("SELECT CAST(montantInitial AS varchar(20)) + '|' + CAST(montantRestant AS varchar(20)) + '|' + CAST(montantFacture AS varchar(20)) + '|' + CAST(IdClientMairie AS varchar(10)) + '|' + nomClient + '|' + telClient + '|' + avoirs FROM dbo.BonMairie WHERE numero = @p0 AND idMag = 1", num))
        ' La caisse a relu ses bons de mairie.
        Assert.Contains(num, caisseDataMgr.BonsMairie.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("numero"))))
    End Sub

    <Fact>
    Public Sub ChampsVidesEtMairieEnDouble()
        Dim mairie = Unique("Mairie"), num = Unique("B")
        ' A mairie with the same name already exists, which makes the second OK report a
        ' duplicate.
        Exec("INSERT INTO dbo.FournMag (type, raison_sociale) VALUES (3, @p0)", mairie)
        ' Counted before the screen opens, so an unchanged count afterwards proves nothing was
        ' added.
        Dim nb = Exec("SELECT COUNT(*) FROM dbo.FournMag")
        Quand(Of frmMairie)(Sub(f)
                                Saisir(f, "tbNom", mairie, "tbCodePostal", "69001", "tbVille", "Lyon", "tbContactMairie", "X", "tbTelOne", "04")
                                ' The address is missing, so the first message is expected.
                                Clic(f, "btOK")
                                Saisir(f, "tbAdresse", "Rue")
                                ' The fields are now complete, so the duplicate name gives the
                                ' second message.
                                Clic(f, "btOK")
                                Saisir(f, "tbNom", "")
                                ' An empty name gives the required-fields message again, and
                                ' IdMairie stays -1.
                                Clic(f, "btOK")
                                Assert.Equal(-1, f.IdMairie)
                            End Sub)
        Menu("mnuMairie")
        ' Menu's timer records the messages in the order they appear.
        Assert.Equal({"Tous les champs sont obligatoires", "Cette établissement existe déjà. Vous pouvez le sélectionner dans la liste", "Tous les champs sont obligatoires"}, Messages)
        Assert.Equal(nb, Exec("SELECT COUNT(*) FROM dbo.FournMag"))

        ' Bon sans numéro, puis sans nom ni téléphone du client, puis sans mairie choisie : rien n'est enregistré.
        Quand(Of frmBonMairie)(Sub(f)
                                   Ctl(Of C1.Win.C1Input.C1TextBox)(f, "tbMontant").Value = 10D
                                   Clic(f, "btOK")
                                   Saisir(f, "tbNumBon", num)
                                   ' Index 0 picks whichever mairie is first in the list.
                                   Ctl(Of ComboBox)(f, "cbMairie").SelectedIndex = 0
                                   Clic(f, "btOK")
                                   Saisir(f, "tbNomClient", "Dupont", "tbTelClient", "0601")
                                   Ctl(Of ComboBox)(f, "cbMairie").SelectedIndex = -1
                                   Clic(f, "btOK")
                                   ' None shows that OK did not close the form; Quand closes it
                                   ' afterwards.
                                   Assert.Equal(DialogResult.None, f.DialogResult)
                               End Sub)
        Menu("mnuBonMairie")
        Assert.Equal(Enumerable.Repeat("Tous les champs sont obligatoires", 3), Messages)
        ' Exec returns Nothing when there is no row, so Null proves no avoir was written.
        Assert.Null(Exec("SELECT id FROM dbo.AvAc WHERE client = @p0", num))
    End Sub

End Class
