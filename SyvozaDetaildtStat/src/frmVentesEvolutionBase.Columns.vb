' Declares the column and parameter enums of frmVentesEvolutionBase. Each colDef member's value
' comes from its position, starting at 0. For most measures, numbered columns 1 to 3 are followed
' by comparison columns named pA_B. The last member gives the total number of columns.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun
Imports Syvoza.slBase


Partial Public Class frmVentesEvolutionBase
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region " COLONNES "

    ''' <summary>
    ''' Values run from 0 (marge) to 9 (nbrJour) in declaration order.
    ''' </summary>
    Public Enum colMenu
        marge
        tauxMarge
        objectif
        passage
        txTransfo
        nbrPieces
        nbrVentes
        nbrPcVt
        panMoy
        nbrJour
    End Enum

    Public Enum colDef
        idElem
        nomElem

        ''' <summary>
        ''' CA1 is 2, because idElem and nomElem hold 0 and 1. Inserting any member shifts every
        ''' later value.
        ''' </summary>
        CA1
        CA2
        CA3

        ''' <summary>
        ''' Each pA_B member pairs two numbered columns of one measure. txMarge, obj, nbPiecesVentes
        ''' and panMoy have only the 2_1 pair. nbJour and pa have none.
        ''' </summary>
        pCA2_CA1
        pCA3_CA1
        pCA3_CA2

        marge1
        marge2
        marge3

        pmarge2_marge1
        pmarge3_marge1
        pmarge3_marge2

        txMarge1
        txMarge2
        txMarge3

        ptxMarge2_txMarge1

        obj1
        real1
        obj2
        real2
        obj3
        real3

        pObj2_Obj1

        passage1
        passage2
        passage3

        pPass2_Pass1
        pPass3_Pass1
        pPass3_Pass2

        transfo1
        transfo2
        transfo3

        pTransfo2_Transfo1
        pTransfo3_Transfo1
        pTransfo3_Transfo2

        nbPiece1
        nbPiece2
        nbPiece3

        pNbPieces2_NbPieces1
        pNbPieces3_NbPieces1
        pNbPieces3_NbPieces2

        nbVente1
        nbVente2
        nbVente3

        pnbVente2_nbVente1
        pnbVente3_nbVente1
        pnbVente3_nbVente2

        nbPiecesVentes1
        nbPiecesVentes2
        nbPiecesVentes3

        pNbPiecesVentes2_nbPiecesVentes1

        panMoy1
        panMoy2
        panMoy3

        ppanMoy2_panMoy1

        nbJour1
        nbJour2
        nbJour3

        pa1
        pa2
        pa3

        ''' <summary>
        ''' lastCol is 63, one past pa3, so it equals the number of columns before it.
        ''' </summary>
        lastCol
    End Enum


#End Region

#Region " PARAM "

    ''' <summary>
    ''' Year is set to 1 explicitly, so Dates is 2.
    ''' </summary>
    Public Enum nbrPeriodEnum As Integer
        Year = 1
        Dates
    End Enum


    ''' <summary>
    ''' elem is 0 and mois is 1. Objectif shares elem's value, so the two compare equal.
    ''' </summary>
    Public Enum typeReqEnum
        elem
        mois
        ' The per-store or per-client request (frmVentesEvolutionBase.Evolutions.vb's name for elem).
        Objectif = elem
    End Enum


#End Region

End Class
