Partial Public Class frmStatRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

    Public Enum ColMenu
        Marge
        PremierAchatVente
        DernierAchatVenteStock
        Stocks
        Critères
        Observation
        Reference
        SemainesStock
        CA
        Remise
    End Enum

    Private Enum ColDef
        IdArt
        EAN
        Image
        Fourn
        Cat
        SCat
        Model
        Coul
        Tail
        Longueur
        Criteres
        Observation
        Reference
        Mag
        QttA
        QttARetro
        QttV
        QttS
        NbrSem
        Ratio
        PAM
        PAT
        PVTA
        MargeA
        DatePremierA
        DateDernierA
        DerniereQttRecue
        PVM
        PVT
        PATV
        MargeV
        RemiseMontant
        PRemise
        CAHT
        Gain
        DatePremiereV
        DateDerniereV
        MontantStock
        PrixVenteStock
        IdMod
        IdCat
        IdFourn
        IdMag
        LastCol
    End Enum

    Private Enum GroupColsEnum
        none
        fourn
        fournCat
        cat
        catFourn
    End Enum

End Class
