Imports C1.Win.C1Ribbon
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports Syvoza.slCommun.Ctrl
Imports Syvoza.slConnect.db
Imports C1.Data
Imports Syvoza.slTools
Imports C1.Win.C1List
Imports Syvoza.Detail.slBase
Imports Syvoza.slCommun
Imports Syvoza.slStVt

Partial Class frmStatRechercheCopyToto
    Inherits Syvoza.slBaseGrid.frmBaseRech



    Friend WithEvents ucDateVSel As Syvoza.slCommun.ucDateRange

    Friend WithEvents ucDateASel As Syvoza.slCommun.ucDateRange

    Friend WithEvents chkNoCumul As System.Windows.Forms.CheckBox

    Friend WithEvents btVendeur As System.Windows.Forms.Button

    Friend WithEvents lblVendeur As System.Windows.Forms.Label

    Friend WithEvents UcProdFilter1 As Syvoza.slStVt.ucBaseProdFilter

    Friend WithEvents btPrintDetail As System.Windows.Forms.Button

    Friend WithEvents DSRechStat As C1.Data.C1DataSet

    Friend WithEvents dvRechStatV As C1.Data.C1DataView

    Friend WithEvents dvZoomStatV As C1.Data.C1DataView
    Friend WithEvents DSZoomStat As C1.Data.C1DataSet

    Friend WithEvents dvZoomStock As C1.Data.C1DataView

    Friend WithEvents dvRechStatA As C1.Data.C1DataView

    Friend WithEvents dvRechStatVVendeur As C1.Data.C1DataView

    Friend WithEvents dvZoomStatVVendeur As C1.Data.C1DataView

    Friend WithEvents dvRechStatAArt As C1.Data.C1DataView

    Friend WithEvents dvRechStatVArt As C1.Data.C1DataView

    Friend WithEvents dvRechStatVHorsGC As C1.Data.C1DataView

    Friend WithEvents dvRechStatVArtHorsGC As C1.Data.C1DataView

    Friend WithEvents dvRechStatVVendeurArt As C1.Data.C1DataView

    Friend WithEvents dvZoomStatA As C1.Data.C1DataView

    Friend WithEvents UcGCFilterTypeVente As Syvoza.slCommun.ucGCFilter

    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox

    Friend WithEvents dvRechStatVGC As C1.Data.C1DataView

    Friend WithEvents dvRechStatVArtGC As C1.Data.C1DataView

    Friend WithEvents btClient As System.Windows.Forms.Button

    Friend WithEvents dvRechStatVArtGCClient As C1.Data.C1DataView

    Friend WithEvents dvRechStatVGCClient As C1.Data.C1DataView

    Friend WithEvents lblClients As System.Windows.Forms.Label

    Friend WithEvents btPostFilter As System.Windows.Forms.Button

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Friend WithEvents cbGroupement As System.Windows.Forms.ComboBox

    Friend WithEvents dvRechStatVArtSansVentes As C1.Data.C1DataView

    Friend WithEvents dvRechStatVArtSansVentesAvecStocks As C1.Data.C1DataView

    Friend WithEvents lblGCFilter As System.Windows.Forms.Label

    Friend WithEvents chkArticlesNonVendusAvecStocks As System.Windows.Forms.CheckBox

    Friend WithEvents chkArticlesNonVendus As System.Windows.Forms.CheckBox

    Friend WithEvents btSelectDepots As System.Windows.Forms.Button

    Friend WithEvents lblDepots As System.Windows.Forms.Label

    Friend WithEvents chkStatAExcludeRetro As System.Windows.Forms.CheckBox

    Friend WithEvents ucDateComSel As Syvoza.slCommun.ucDateRange

    Friend WithEvents btPrepareCommande As System.Windows.Forms.Button

    Friend WithEvents btValidCommande As System.Windows.Forms.Button

    Friend WithEvents dvRechStatVArtUnMagToto As C1.Data.C1DataView

    Friend WithEvents dvRechStatVArtHorsGCUnMagToto As C1.Data.C1DataView

    Friend WithEvents btDisposDepot As System.Windows.Forms.Button

End Class
