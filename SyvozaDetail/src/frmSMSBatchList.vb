Imports Syvoza.Detail.EFidel
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools


''' <summary>
''' Search, grid and layout behaviour all come from frmBaseRech.
''' </summary>
Public Class frmSMSBatchList

#Region "Grille"
    ''' <summary>Colonnes de la grille, dans l'ordre de myColList.</summary>
    Private Enum colDef
        ''' <summary>
        ''' The enum values are the grid column indexes, in the same order as myColList; lastCol
        ''' equals the column count, 4.
        ''' </summary>
        nom = 0
        modele
        dateCreation
        dateEnvoi
        lastCol
    End Enum

    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc("Envoi", cGridColDesc.gridColType.text),
        New cGridColDesc("Modèle", cGridColDesc.gridColType.text),
        New cGridColDesc("Créé le", cGridColDesc.gridColType.typeDate),
        New cGridColDesc("Envoyé le", cGridColDesc.gridColType.typeDate)}
#End Region

    Public Sub New()
        InitializeComponent()
        ' The column list and the no-total-row setting are assigned in the constructor, before any
        ' grid preparation or search.
        ColList = myColList
        hasTotalRow = False
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        ' Only the send-date column shows hours and minutes; the creation date keeps its column's
        ' default date format.
        fgResult.Cols(colDef.dateEnvoi).Format = "dd/MM/yyyy HH:mm"
    End Sub

    ''' <summary>
    ''' Les envois dont la date d'envoi tombe dans la période d'envoi (bornes comprises) ; un envoi
    ''' immédiat, sans date programmée, part à sa création.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim debut As Date = ucSendDate.StartDate
        ' Adding a day makes fin an exclusive bound: with an end date of 5 March at midnight, a
        ' send at 5 March 23:59 still passes the strict "< fin" test.
        Dim fin As Date = ucSendDate.EndDate.AddDays(1)

        BeginDatabaseSearch()
        Using db As New dcRechFidelDataContext(gDBConfigMgr.cxString)
            ' The inner join leaves out any batch whose idModele matches no SMSModele row.
            Dim lst = (From b In db.SMSBatch Join m In db.SMSModele On b.idModele Equals m.id
                       Let dateEnvoi = If(b.dateEnvoi, b.dateCreation)
                       Where dateEnvoi >= debut And dateEnvoi < fin
                       Order By dateEnvoi
                       Select b.nom, modele = m.nom, b.dateCreation, dateEnvoi).ToList
            ' The query runs at ToList, so the database search ends before the grid is filled.
            EndDatabaseSearch()

            For Each b In lst
                Dim gr As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add
                gr(colDef.nom) = b.nom
                gr(colDef.modele) = b.modele
                gr(colDef.dateCreation) = b.dateCreation
                gr(colDef.dateEnvoi) = b.dateEnvoi
            Next
            Return lst.Count
        End Using
    End Function

    Private Sub ucSendDate_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ucSendDate.ValueChanged
        ' The action buttons are disabled because the grid still holds rows for the previous
        ' period.
        EnableActionButtons(False)
    End Sub

End Class
