''' <summary>
''' Droits d'un utilisateur (dbo.users.droits est la somme des droits accordés) ; un écran exige
''' l'un d'eux par RequiredAccess. Les écrits d'un même droit partagent sa valeur.
''' </summary>
Public Enum UserAccess
    Aucun = 0
    Stat = 1
    Stats = 1
    Statistiques = 1
    accDetail = 2
    cDetail = 2
    Synthese = 4
    Invent = 8
    Warn = 16
    [readOnly] = 32
    eUsageRead = 32
    acc_write = 64
    uaModifier = 64
    full = 128
    Access_Restricted2 = 256
    Admin = 512
    acADMIN = 512
    uAdmin = 512
End Enum

''' <summary>Page d'aide d'un écran.</summary>
Public Enum HelpPage
    dtStat_EvolCA = 1
End Enum

''' <summary>Droits propres au poste de travail.</summary>
Public Enum PosteAccess
    OPT_PRIX_FOURN = 1
    stockSpec = 2
    FournisseurReadOnly = 3
    cSpecifPrixArtFact = 4
    OA_ModifListePrix_Distrib = 5
End Enum

''' <summary>Bits de Ticket.optionTicket.</summary>
<Flags()>
Public Enum TicketOptions
    TicketVenteReglt = 1
End Enum

''' <summary>Table des éléments d'un sélecteur : magasins (valeur par défaut), clients ou jours.</summary>
Public Enum FilterTableType
    FilterTableType_Magasin = 0
    Mag = 0
    tMag = 0
    Clients = 1
    jour = 2
End Enum
