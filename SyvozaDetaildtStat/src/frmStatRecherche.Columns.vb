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

    ''' <summary>
    ''' Values run from IdArt = 0 in declared order and serve as grid column indexes. For example,
    ''' Fourn is 3 and IdMod is 39.
    ''' </summary>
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
        ''' <summary>
        ''' LastCol is 43, one past IdMag, which equals the number of columns before it. The aliases
        ''' below take explicit values and do not move it.
        ''' </summary>
        LastCol
        ' The same columns under the names frmStatRecherche.ResultGrid.vb uses
        CodeB_EAN = EAN
        NomMod = Model
        Couleur = Coul
        Taille = Tail
        CritMod = Criteres
        ObsMod = Observation
        RefMod = Reference
        NomMag = Mag
        QttCol = QttA
        QttRetroColResultat = QttARetro
        QttNetCol = QttV
        StockColResultat = QttS
        NbrSemCol = NbrSem
        VarPaCol = Ratio
        PuMoyPaCol = PAM
        PaTotCol = PAT
        PvCourantTotCol = PVTA
        TauxMargeCol = MargeA
        PremEntCol = DatePremierA
        DernEntCol = DateDernierA
        LastQttRecueCol = DerniereQttRecue
        PuTtcMoyCol = PVM
        PvTotCol = PVT
        PaTotNetCol = PATV
        TauxMargeVteCol = MargeV
        RemiseTotCol = RemiseMontant
        PcRemiseCol = PRemise
        PvHtTotCol = CAHT
        TvaTotCol = Gain
        PremVteCol = DatePremiereV
        DernVteCol = DateDerniereV
        PatStockCol = MontantStock
        PvhStockCol = PrixVenteStock
    End Enum

    Private Enum GroupColsEnum
        none
        fourn
        fournCat
        cat
        catFourn
    End Enum

End Class
