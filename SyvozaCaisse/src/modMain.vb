Imports Syvoza.slConnect.defs

''' <summary>
''' Démarrage de la caisse : ouvre la session sur la base des paramètres (connexion de slConnect,
''' poste de slBase), lit les données de la caisse, puis la fenêtre principale.
''' </summary>
Module modMain

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        gDBConfigMgr.Connect()
        Syvoza.slCaisse.defs.caisseDataMgr.RefreshDataFromDB()

        Application.Run(New frmMain)
    End Sub

End Module
