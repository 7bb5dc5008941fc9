' Définitions communes : énumérations partagées entre les écrans et variables globales.
' Chaque écran nomme les membres à sa façon ; un même sens a une seule valeur, car les valeurs
' passent d'un écran à l'autre (et vers la base : procédures, vues, options enregistrées).
Namespace defs

    ''' <summary>
    ''' Type de statistique. 1 achats, 2 ventes, 3 comparatif sur la base des achats, 4 comparatif
    ''' sur la base des ventes (frmStatRecherche.Results compare avec 1 et 3 ; GetStatTotals reçoit la valeur).
    ''' </summary>
    Public Enum TypeStatEnum
        achat = 1
        Achats = 1
        cStatAchat = 1
        eStatAchat = 1
        typeStatA = 1
        tsACH = 1
        GlobalPur = 1
        statVenteAnClte = 1
        statForVentes = 1
        Marqu = 1
        AchatMag = 1
        Quantité = 1
        Marque = 1
        vente = 2
        Ventes = 2
        cStatVente = 2
        typeStatV = 2
        tsVTE = 2
        GlobalVente = 2
        statVenteAnCourant = 2
        statForAchats = 2
        Modele = 2
        VenteMag = 2
        Quantité_Prix_Actualisé = 2
        Magasin = 2
        cRemises = 2
        AchatVente = 3
        AchatsVentes = 3
        cStatAchatVente = 3
        tsACV = 3
        MIXTE_ACHAT = 3
        STOCK = 3
        statVenteAnClteCourant = 3
        statForAll = 3
        SsFamille = 3
        AchatMouv = 3
        Valeur = 3
        PA = 3
        VenteAchat = 4
        VentesAchats = 4
        cStatVenteAchat = 4
        tsVTA = 4
        MIXTE_VENTE = 4
        FACTACHAT = 4
        statVenteAnCourantClte = 4
        statForStock = 4
        Serie = 4
        VenteMouv = 4
        Valeur_Prix_Actualisé = 4
    End Enum

    ''' <summary>
    ''' Type de vente filtré (commandes GC : commandes des clients et commandes internes).
    ''' 0 toutes (défaut des options "GCMode"), 1 hors GC, 2 GC seules, 3 clients, 4 internes.
    ''' </summary>
    Public Enum GCFilterMode
        All = 0
        All_mode = 0
        tousLesCommandes = 0
        [Global] = 0
        AllGc = 0
        excludePVC_GC = 0
        Gamme = 0
        NoneGCOnly = 1
        NoGC_mode = 1
        sansCommandeGC = 1
        excludeGC = 1
        GcDescludGc = 1
        Vendu = 1
        GCOnly = 2
        GC_mode = 2
        commandesGCSeules = 2
        onlyGC = 2
        ClientOnly = 3
        onlyPVC = 3
        Internal = 4
        onlyGC_PVC = 4
    End Enum

    ''' <summary>
    ''' Période. Les noms "pt*", "Periode*" (frmCompareObjCA) et "e*" (frmSyntCAVendeur) nomment la
    ''' période choisie par ce qu'en montre le détail : une année se détaille par mois (ptMois =
    ''' ANNEES), un mois par jour (ptJour = MOIS) ; une plage d'un mois au plus se détaille par jour
    ''' (eMois = JOUR), d'un an par semaine (eAnnee = SEMAINE), de plusieurs ans par mois
    ''' (eMultipleAnnee = MOIS).
    ''' </summary>
    Public Enum TypePeriodeEnum
        JOUR = 1
        tpJours = 1
        eMois = 1
        SEMAINE = 2
        ptWeek = 2
        eAnnee = 2
        MOIS = 3
        tpMois = 3
        eMultipleAnnee = 3
        ptJour = 3
        PeriodeJour = 3
        ANNEES = 4
        tpAnnees = 4
        Annee = 4
        ptMois = 4
        PeriodeMois = 4
        PERSO = 5
        Libre = 5
        ptTotal = 5
        ptQuinz = 6
        ptWeekEnd = 7
    End Enum

    ''' <summary>Type d'une ligne de TotalPeriode : 0 à 2 cumuls, 3 année, 4 mois, 5 jour.</summary>
    Public Enum TypePeriodeFiscale As Byte
        Perpetuel = 0
        AnnCourant = 1
        AnnPrecedent = 2
        Ann = 3
        Annee = 3
        Mois = 4
        Jour = 5
    End Enum

    ''' <summary>Orientation d'impression (option "Orientation", 2 par défaut).</summary>
    Public Enum EPrintMode
        Portrait = 1
        Paysage = 2
    End Enum

    ''' <summary>Conversions de valeurs.</summary>
    Public Class CV
        ''' <summary>Montant arrondi au centime.</summary>
        Public Shared Function CMoney(ByVal value As Double) As Double
            Return CDbl(Math.Round(CDec(value), 2, MidpointRounding.AwayFromZero))
        End Function
    End Class

    Public Module CommunDefs
        ''' <summary>Sélection des magasins (dbo.filterMag de l'utilisateur).</summary>
        Public ReadOnly gMagSelector As New cBaseElemSel(FilterTableType.Mag)
        ''' <summary>Sélection des clients.</summary>
        Public ReadOnly gClientSelector As New cBaseElemSel(FilterTableType.Clients)
        ''' <summary>Droits du poste de travail.</summary>
        Public ReadOnly gAdminOptMgr As New cAdminOptMgr
        ''' <summary>Options générales de l'installation.</summary>
        Public ReadOnly gGlobalOptions As New cGlobalOptions
        ''' <summary>Modèle consulté.</summary>
        Public ReadOnly gModInfo As New cModInfo
        ''' <summary>Mots clés insérables dans un modèle de SMS.</summary>
        Public ReadOnly SMSKeywordList As New List(Of ListItem) From {
            New ListItem("CIVILITE", 1), New ListItem("NOM", 2), New ListItem("PRENOM", 3), New ListItem("MAGASIN", 4)}
    End Module

End Namespace
