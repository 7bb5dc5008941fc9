Imports System.Data.SqlClient
Imports Syvoza.Detail.dtStat
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools

''' <summary>
''' Démarrage : ouvre la session sur la base des paramètres (connexion de slConnect, poste de
''' slBase), prépare la clôture fiscale et en donne les avertissements, puis la fenêtre principale.
''' </summary>
Module modMain

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        gDBConfigMgr.Connect()

        ' Les dates de l'exercice fiscal sont mises en cache ici, avant tout écran de clôture.
        ClotureMgr.Init()
        If ClotureMgr.DetectPeriodeChange() Then
            SyvozaMessage.Show("L'exercice fiscal est terminé : ses totaux sont passés en exercice précédent.", "Clôture fiscale", , MessageBoxIcon.Information)
        End If
        If ClotureMgr.MustArchive() Then
            SyvozaMessage.Show("Des clôtures fiscales n'ont pas été archivées.", "Clôture fiscale", , MessageBoxIcon.Warning)
        End If
        Dim msg As String = ClotureMgr.CheckPreviousCloture()
        If msg <> "" Then SyvozaMessage.Show(msg, "Clôture fiscale", , MessageBoxIcon.Warning)

        Application.Run(New frmMain)
    End Sub

    ''' <summary>Titre de la fenêtre principale : programme, poste et utilisateur connecté.</summary>
    Friend Function TitreSession(ByVal programme As String) As String
        Return String.Format("{0} - poste {1} - {2}", programme, MyPoste.PosteId, New SqlConnectionStringBuilder(gDBConfigMgr.cxString).UserID)
    End Function

End Module
