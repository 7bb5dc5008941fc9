Imports Syvoza.Detail.dtStat
Imports Syvoza.Detail.EFidel
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Fenêtre principale : son menu ouvre chacun des écrans qu'aucun autre n'ouvre, avec ce qu'il
''' demande (type de statistique, d'article, de période).
''' </summary>
Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Created with the form, so the constructor can register it as the main menu and add it to
    ''' Controls before any entry is built. Every top-level Menu call hangs off its Items.
    ''' </summary>
    Private ReadOnly mnuMain As New MenuStrip

    ''' <summary>Découpage choisi dans frmGetPeriode, repris à l'ouverture suivante.</summary>
    Private _periode As TypePeriodeEnum = TypePeriodeEnum.tpMois

    Public Sub New()
        ' TitreSession reads the user ID from gDBConfigMgr.cxString, so the connection string must
        ' be set before this form is built. Main builds the form only after calling
        ' gDBConfigMgr.Connect.
        Text = TitreSession("Syvoza Détail")
        ClientSize = New Size(760, 420)
        StartPosition = FormStartPosition.CenterScreen
        MainMenuStrip = mnuMain
        Controls.Add(mnuMain)

#Region "Statistiques"
        ' Menu returns the new entry so children can be added under it. s is reused for each
        ' submenu in turn, and entries show in the order they are added.
        Dim m = Menu(mnuMain.Items, "&Statistiques")
        Dim s = Menu(m.DropDownItems, "Statistiques &articles")
        ' The lambda runs only on click. Each click builds a fresh frmStatRecherche through Ouvrir
        ' and disposes of it after the modal dialog, so nothing carries over from one opening to
        ' the next.
        Item(s, "&Achats", Sub() Ouvrir(Of frmStatRecherche)(Sub(f) f.ShowDialog(TypeStatEnum.Achats)))
        Item(s, "&Ventes", Sub() Ouvrir(Of frmStatRecherche)(Sub(f) f.ShowDialog(TypeStatEnum.Ventes)))
        Item(s, "Achats / ventes (sur les a&chats)", Sub() Ouvrir(Of frmStatRecherche)(Sub(f) f.ShowDialog(TypeStatEnum.AchatsVentes)))
        Item(s, "Ventes / achats (sur les ve&ntes)", Sub() Ouvrir(Of frmStatRecherche)(Sub(f) f.ShowDialog(TypeStatEnum.VentesAchats)))
        s = Menu(m.DropDownItems, "Statistiques articles et &commandes")
        ' These are the same four choices, opened through frmStatRechercheCopyToto. The third and
        ' fourth pass AchatVente and VenteAchat, which are different members from the AchatsVentes
        ' and VentesAchats used above.
        Item(s, "&Achats", Sub() Ouvrir(Of frmStatRechercheCopyToto)(Sub(f) f.ShowDialog(TypeStatEnum.Achats)))
        Item(s, "&Ventes", Sub() Ouvrir(Of frmStatRechercheCopyToto)(Sub(f) f.ShowDialog(TypeStatEnum.Ventes)))
        Item(s, "Achats / ventes (sur les a&chats)", Sub() Ouvrir(Of frmStatRechercheCopyToto)(Sub(f) f.ShowDialog(TypeStatEnum.AchatVente)))
        Item(s, "Ventes / achats (sur les ve&ntes)", Sub() Ouvrir(Of frmStatRechercheCopyToto)(Sub(f) f.ShowDialog(TypeStatEnum.VenteAchat)))
        s = Menu(m.DropDownItems, "&Historique")
        Item(s, "&Achats", Sub() Ouvrir(Of frmStatHistorique)(Sub(f) f.ShowDialog(TypeStatEnum.typeStatA)))
        Item(s, "&Ventes", Sub() Ouvrir(Of frmStatHistorique)(Sub(f) f.ShowDialog(TypeStatEnum.typeStatV)))
        s = Menu(m.DropDownItems, "Hit-&parade")
        Item(s, "&Achats", Sub() Ouvrir(Of frmHitParade)(Sub(f) f.ShowDialog(TypeStatEnum.achat)))
        Item(s, "&Ventes", Sub() Ouvrir(Of frmHitParade)(Sub(f) f.ShowDialog(TypeStatEnum.vente)))
        s = Menu(m.DropDownItems, "Articles &hors stock")
        Item(s, "&Cartes cadeau", Sub() Ouvrir(Of frmStatArticlesSpeciaux)(Sub(f) f.ShowDialog(TypeArticleSpecial.CarteCadeau)))
        Item(s, "&Services", Sub() Ouvrir(Of frmStatArticlesSpeciaux)(Sub(f) f.ShowDialog(TypeArticleSpecial.Service)))
        ' Added straight to the Statistiques menu after its submenus, so these three entries
        ' appear below them.
        Item(m, "&Remises", Sub() Ouvrir(Of frmStatRemises)(Sub(f) f.ShowDialog()))
        Item(m, "Stock et &ventes", Sub() Ouvrir(Of frmStockStatV)(Sub(f) f.ShowDialog()))
        Item(m, "Répartition couleurs / &tailles", Sub() Ouvrir(Of frmRepartCTL)(Sub(f) f.ShowDialog(TypeBon.Inventaire)))
#End Region
#Region "Chiffre d'affaires"
        m = Menu(mnuMain.Items, "&Chiffre d'affaires")
        Item(m, "&Synthèse des ventes", Sub() Ouvrir(Of frmCASyntVente)(Sub(f) f.ShowDialog()))
        Item(m, "&Evolution du chiffre d'affaires", Sub() Ouvrir(Of frmCAEvolution)(Sub(f) f.ShowDialog()))
        Item(m, "Evolution de la &fréquentation", Sub() Ouvrir(Of frmPassageEvolution)(Sub(f) f.ShowDialog()))
        Item(m, "Fréquentation par &heure", Sub() Ouvrir(Of frmPassageRepart)(Sub(f) f.ShowDialog()))
        Item(m, "Chiffre d'affaires par &vendeur", Sub() Ouvrir(Of frmSyntCAVendeur)(Sub(f) f.ShowDialog()))
        Item(m, "Evolution des ventes par &magasin", Sub() Ouvrir(Of frmVentesEvolutionMag)(Sub(f) f.ShowDialog()))
        Item(m, "Evolution des ventes par &client", Sub() Ouvrir(Of frmVentesEvolutionClient)(Sub(f) f.ShowDialog()))
        ' This is the only entry that keeps state. The current _periode is handed to the dialog
        ' and replaced by f.Result only on OK, so Cancel keeps the previous choice, which starts
        ' as tpMois. f.Result is read inside montrer, before Ouvrir disposes of the form.
        Item(m, "&Découpage de la période...", Sub() Ouvrir(Of frmGetPeriode)(Sub(f) If f.ShowDialog(_periode) = DialogResult.OK Then _periode = f.Result))
#End Region
#Region "Objectifs et clôture"
        m = Menu(mnuMain.Items, "&Objectifs")
        Item(m, "&Saisie des objectifs", Sub() Ouvrir(Of frmSaisieObj)(Sub(f) f.ShowDialog()))
        Item(m, "&Objectifs et chiffre d'affaires", Sub() Ouvrir(Of frmCompareObjCA)(Sub(f) f.ShowDialog()))
        m = Menu(mnuMain.Items, "Clôture &fiscale")
        Item(m, "&Clôturer", Sub() Ouvrir(Of frmClotureFiscale)(Sub(f) f.ShowDialog()))
        Item(m, "&Visualiser les clôtures", Sub() Ouvrir(Of frmVisualisationFiscale)(Sub(f) f.ShowDialog()))
#End Region
#Region "SMS"
        m = Menu(mnuMain.Items, "S&MS")
        ' Item returns the entry, so its Name can be set in the same statement.
        Item(m, "&Envoyer des SMS...", AddressOf EnvoiSMS).Name = "mnuSMSEnvoi"
        Item(m, "&Liste des envois", Sub() Ouvrir(Of frmSMSBatchList)(Sub(f) f.ShowDialog())).Name = "mnuSMSEnvois"
#End Region
    End Sub

#Region "Menu"
    Private Shared Function Menu(ByVal items As ToolStripItemCollection, ByVal text As String) As ToolStripMenuItem
        Dim mnu As New ToolStripMenuItem(text)
        items.Add(mnu)
        Return mnu
    End Function

    ''' <summary>
    ''' The Click handler drops sender and e and calls the parameterless action, so each menu line
    ''' can pass a plain lambda or AddressOf.
    ''' </summary>
    Private Shared Function Item(ByVal parent As ToolStripMenuItem, ByVal text As String, ByVal action As Action) As ToolStripMenuItem
        Dim mnu As New ToolStripMenuItem(text, Nothing, Sub(sender, e) action())
        parent.DropDownItems.Add(mnu)
        Return mnu
    End Function

    ''' <summary>Crée l'écran, l'ouvre par montrer (son ShowDialog et ses arguments), puis le libère.</summary>
    Private Shared Sub Ouvrir(Of T As {Form, New})(ByVal montrer As Action(Of T))
        ' ShowDialog does not dispose of a form when it closes, so Using frees it once montrer
        ' returns. Anything the caller needs from the form must therefore be read inside montrer.
        Using frm As New T
            montrer(frm)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' frmSMSModelList bâtit l'envoi (modèle, nom, date programmée) pour le compte SMS des
    ''' paramètres ; l'envoi qu'il rend sur OK est enregistré ici.
    ''' </summary>
    Private Sub EnvoiSMS()
        Using frm As New frmSMSModelList
            ' The SMS account code comes from My.Settings.SMSCode. Any result other than OK saves
            ' nothing.
            If frm.ShowDialog(My.Settings.SMSCode) = DialogResult.OK Then
                ' A DataContext is opened for this save only. If SubmitChanges throws, the
                ' exception leaves the click handler and the batch is not stored.
                Using db As New dcRechFidelDataContext(gDBConfigMgr.cxString)
                    ' BatchInfo is read while the dialog is still alive, because the outer Using
                    ' ends only after the save.
                    db.SMSBatch.InsertOnSubmit(frm.BatchInfo)
                    db.SubmitChanges()
                End Using
            End If
        End Using
    End Sub

End Class
