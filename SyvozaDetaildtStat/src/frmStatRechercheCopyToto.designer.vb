Imports C1.Win.C1FlexGrid
Imports C1.Data
Imports C1.Win.C1List
Imports C1.Win.C1Sizer
Imports System.Windows.Forms

Partial Public Class frmStatRechercheCopyToto
    Inherits slBaseGrid.frmBaseRech

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRechercheCopyToto))
        Me.ucDateVSel = New Syvoza.slCommun.ucDateRange
        Me.ucDateASel = New Syvoza.slCommun.ucDateRange
        Me.chkNoCumul = New System.Windows.Forms.CheckBox
        Me.btVendeur = New System.Windows.Forms.Button
        Me.lblVendeur = New System.Windows.Forms.Label
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter
        Me.btPrintDetail = New System.Windows.Forms.Button
        Me.DSRechStat = New C1.Data.C1DataSet
        Me.dvRechStatV = New C1.Data.C1DataView
        Me.dvZoomStatV = New C1.Data.C1DataView
        Me.DSZoomStat = New C1.Data.C1DataSet
        Me.dvZoomStock = New C1.Data.C1DataView
        Me.dvRechStatA = New C1.Data.C1DataView
        Me.dvRechStatVVendeur = New C1.Data.C1DataView
        Me.dvZoomStatVVendeur = New C1.Data.C1DataView
        Me.dvRechStatAArt = New C1.Data.C1DataView
        Me.dvRechStatVArt = New C1.Data.C1DataView
        Me.dvRechStatVHorsGC = New C1.Data.C1DataView
        Me.dvRechStatVArtHorsGC = New C1.Data.C1DataView
        Me.dvRechStatVVendeurArt = New C1.Data.C1DataView
        Me.dvZoomStatA = New C1.Data.C1DataView
        Me.gbOptions = New System.Windows.Forms.GroupBox
        Me.chkArticlesNonVendusAvecStocks = New System.Windows.Forms.CheckBox
        Me.chkArticlesNonVendus = New System.Windows.Forms.CheckBox
        Me.lblGCFilter = New System.Windows.Forms.Label
        Me.lblClients = New System.Windows.Forms.Label
        Me.btClient = New System.Windows.Forms.Button
        Me.UcGCFilterTypeVente = New Syvoza.slCommun.ucGCFilter
        Me.dvRechStatVGC = New C1.Data.C1DataView
        Me.dvRechStatVArtGC = New C1.Data.C1DataView
        Me.dvRechStatVArtGCClient = New C1.Data.C1DataView
        Me.dvRechStatVGCClient = New C1.Data.C1DataView
        Me.btPostFilter = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbGroupement = New System.Windows.Forms.ComboBox
        Me.dvRechStatVArtSansVentes = New C1.Data.C1DataView
        Me.dvRechStatVArtSansVentesAvecStocks = New C1.Data.C1DataView
        Me.btSelectDepots = New System.Windows.Forms.Button
        Me.lblDepots = New System.Windows.Forms.Label
        Me.chkStatAExcludeRetro = New System.Windows.Forms.CheckBox
        Me.ucDateComSel = New Syvoza.slCommun.ucDateRange
        Me.btPrepareCommande = New System.Windows.Forms.Button
        Me.btValidCommande = New System.Windows.Forms.Button
        Me.dvRechStatVArtUnMagToto = New C1.Data.C1DataView
        Me.dvRechStatVArtHorsGCUnMagToto = New C1.Data.C1DataView
        Me.btDisposDepot = New System.Windows.Forms.Button
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSZoomStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatVVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatAArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVVendeurArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOptions.SuspendLayout()
        CType(Me.dvRechStatVGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtGCClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVGCClient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtSansVentes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtSansVentesAvecStocks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtUnMagToto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArtHorsGCUnMagToto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        '
        'lblNoResult
        '
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = CType(15, C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.btDisposDepot)
        Me.szDialog.Controls.Add(Me.btValidCommande)
        Me.szDialog.Controls.Add(Me.btPrepareCommande)
        Me.szDialog.Controls.Add(Me.ucDateComSel)
        Me.szDialog.Controls.Add(Me.chkStatAExcludeRetro)
        Me.szDialog.Controls.Add(Me.lblDepots)
        Me.szDialog.Controls.Add(Me.btSelectDepots)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.Controls.Add(Me.cbGroupement)
        Me.szDialog.Controls.Add(Me.btPostFilter)
        Me.szDialog.Controls.Add(Me.gbOptions)
        Me.szDialog.Controls.Add(Me.btPrintDetail)
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.Controls.Add(Me.chkNoCumul)
        Me.szDialog.Controls.Add(Me.ucDateVSel)
        Me.szDialog.Controls.Add(Me.ucDateASel)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateASel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateVSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkNoCumul, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintDetail, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbOptions, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPostFilter, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbGroupement, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSelectDepots, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblDepots, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkStatAExcludeRetro, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateComSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrepareCommande, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btValidCommande, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btDisposDepot, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 479)
        Me.C1StatusBar1.Size = New System.Drawing.Size(1097, 23)
        '
        'ucDateVSel
        '
        Me.ucDateVSel.IsReadOnly = False
        resources.ApplyResources(Me.ucDateVSel, "ucDateVSel")
        Me.ucDateVSel.Name = "ucDateVSel"
        Me.ucDateVSel.TitleBold = False
        Me.ucDateVSel.TitleText = "Période &vente:"
        '
        'ucDateASel
        '
        Me.ucDateASel.IsReadOnly = False
        resources.ApplyResources(Me.ucDateASel, "ucDateASel")
        Me.ucDateASel.Name = "ucDateASel"
        Me.ucDateASel.TitleBold = False
        Me.ucDateASel.TitleText = "Période &achats:"
        '
        'chkNoCumul
        '
        resources.ApplyResources(Me.chkNoCumul, "chkNoCumul")
        Me.chkNoCumul.Name = "chkNoCumul"
        Me.tTip.SetToolTip(Me.chkNoCumul, resources.GetString("chkNoCumul.ToolTip"))
        Me.chkNoCumul.UseVisualStyleBackColor = True
        '
        'btVendeur
        '
        resources.ApplyResources(Me.btVendeur, "btVendeur")
        Me.btVendeur.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btVendeur.Name = "btVendeur"
        '
        'lblVendeur
        '
        resources.ApplyResources(Me.lblVendeur, "lblVendeur")
        Me.lblVendeur.Name = "lblVendeur"
        '
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = True
        Me.UcProdFilter1.AllowZeroBarCode = True
        Me.UcProdFilter1.idCat = -1
        Me.UcProdFilter1.idCrit = -1
        Me.UcProdFilter1.idFourn = -1
        Me.UcProdFilter1.idMod = -1
        Me.UcProdFilter1.idSCat = -1
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'btPrintDetail
        '
        resources.ApplyResources(Me.btPrintDetail, "btPrintDetail")
        Me.btPrintDetail.Name = "btPrintDetail"
        '
        'DSRechStat
        '
        Me.DSRechStat.DataLibrary = "slDataLibrary"
        Me.DSRechStat.DataLibraryUrl = ""
        Me.DSRechStat.DataSetDef = "DSRechStat"
        Me.DSRechStat.EnforceConstraints = False
        Me.DSRechStat.FillOnRequest = False
        Me.DSRechStat.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechStat.Name = "DSRechStat"
        Me.DSRechStat.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechStat.SchemaDef = Nothing
        '
        'dvRechStatV
        '
        Me.dvRechStatV.AllowAddNew = False
        Me.dvRechStatV.AllowDelete = False
        Me.dvRechStatV.DataSet = Me.DSRechStat
        Me.dvRechStatV.Sort = "idMod"
        Me.dvRechStatV.TableName = ""
        Me.dvRechStatV.TableViewName = "RechStatV"
        '
        'dvZoomStatV
        '
        Me.dvZoomStatV.AllowAddNew = False
        Me.dvZoomStatV.AllowDelete = False
        Me.dvZoomStatV.DataSet = Me.DSZoomStat
        Me.dvZoomStatV.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatV.TableName = ""
        Me.dvZoomStatV.TableViewName = "ZoomStatV"
        '
        'DSZoomStat
        '
        Me.DSZoomStat.DataLibrary = "slDataLibrary"
        Me.DSZoomStat.DataLibraryUrl = ""
        Me.DSZoomStat.DataSetDef = "DSZoomStat"
        Me.DSZoomStat.EnforceConstraints = False
        Me.DSZoomStat.FillOnRequest = False
        Me.DSZoomStat.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSZoomStat.Name = "DSZoomStat"
        Me.DSZoomStat.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSZoomStat.SchemaDef = Nothing
        '
        'dvZoomStock
        '
        Me.dvZoomStock.AllowAddNew = False
        Me.dvZoomStock.AllowDelete = False
        Me.dvZoomStock.DataSet = Me.DSZoomStat
        Me.dvZoomStock.TableName = ""
        Me.dvZoomStock.TableViewName = "ZoomStock"
        '
        'dvRechStatA
        '
        Me.dvRechStatA.AllowAddNew = False
        Me.dvRechStatA.AllowDelete = False
        Me.dvRechStatA.DataSet = Me.DSRechStat
        Me.dvRechStatA.Sort = "idMod"
        Me.dvRechStatA.TableName = ""
        Me.dvRechStatA.TableViewName = "RechStatA"
        '
        'dvRechStatVVendeur
        '
        Me.dvRechStatVVendeur.AllowAddNew = False
        Me.dvRechStatVVendeur.AllowDelete = False
        Me.dvRechStatVVendeur.DataSet = Me.DSRechStat
        Me.dvRechStatVVendeur.Sort = "idMod"
        Me.dvRechStatVVendeur.TableName = ""
        Me.dvRechStatVVendeur.TableViewName = "RechStatVVendeur"
        '
        'dvZoomStatVVendeur
        '
        Me.dvZoomStatVVendeur.AllowAddNew = False
        Me.dvZoomStatVVendeur.AllowDelete = False
        Me.dvZoomStatVVendeur.DataSet = Me.DSZoomStat
        Me.dvZoomStatVVendeur.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatVVendeur.TableName = ""
        Me.dvZoomStatVVendeur.TableViewName = "ZoomStatVVendeur"
        '
        'dvRechStatAArt
        '
        Me.dvRechStatAArt.AllowAddNew = False
        Me.dvRechStatAArt.AllowDelete = False
        Me.dvRechStatAArt.DataSet = Me.DSRechStat
        Me.dvRechStatAArt.Sort = "idArt"
        Me.dvRechStatAArt.TableName = ""
        Me.dvRechStatAArt.TableViewName = "RechStatAArt"
        '
        'dvRechStatVArt
        '
        Me.dvRechStatVArt.AllowAddNew = False
        Me.dvRechStatVArt.AllowDelete = False
        Me.dvRechStatVArt.DataSet = Me.DSRechStat
        Me.dvRechStatVArt.Sort = "idArt"
        Me.dvRechStatVArt.TableName = ""
        Me.dvRechStatVArt.TableViewName = "RechStatVArt"
        '
        'dvRechStatVHorsGC
        '
        Me.dvRechStatVHorsGC.AllowAddNew = False
        Me.dvRechStatVHorsGC.AllowDelete = False
        Me.dvRechStatVHorsGC.DataSet = Me.DSRechStat
        Me.dvRechStatVHorsGC.Sort = "idMod"
        Me.dvRechStatVHorsGC.TableName = ""
        Me.dvRechStatVHorsGC.TableViewName = "RechStatVHorsGC"
        '
        'dvRechStatVArtHorsGC
        '
        Me.dvRechStatVArtHorsGC.AllowAddNew = False
        Me.dvRechStatVArtHorsGC.AllowDelete = False
        Me.dvRechStatVArtHorsGC.DataSet = Me.DSRechStat
        Me.dvRechStatVArtHorsGC.Sort = "idArt"
        Me.dvRechStatVArtHorsGC.TableName = ""
        Me.dvRechStatVArtHorsGC.TableViewName = "RechStatVArtHorsGC"
        '
        'dvRechStatVVendeurArt
        '
        Me.dvRechStatVVendeurArt.AllowAddNew = False
        Me.dvRechStatVVendeurArt.AllowDelete = False
        Me.dvRechStatVVendeurArt.DataSet = Me.DSRechStat
        Me.dvRechStatVVendeurArt.Sort = "idArt"
        Me.dvRechStatVVendeurArt.TableName = ""
        Me.dvRechStatVVendeurArt.TableViewName = "RechStatVVendeurArt"
        '
        'dvZoomStatA
        '
        Me.dvZoomStatA.AllowAddNew = False
        Me.dvZoomStatA.AllowDelete = False
        Me.dvZoomStatA.DataSet = Me.DSZoomStat
        Me.dvZoomStatA.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatA.TableName = ""
        Me.dvZoomStatA.TableViewName = "ZoomStatA"
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.chkArticlesNonVendusAvecStocks)
        Me.gbOptions.Controls.Add(Me.chkArticlesNonVendus)
        Me.gbOptions.Controls.Add(Me.lblGCFilter)
        Me.gbOptions.Controls.Add(Me.lblClients)
        Me.gbOptions.Controls.Add(Me.btClient)
        Me.gbOptions.Controls.Add(Me.btVendeur)
        Me.gbOptions.Controls.Add(Me.UcGCFilterTypeVente)
        Me.gbOptions.Controls.Add(Me.lblVendeur)
        resources.ApplyResources(Me.gbOptions, "gbOptions")
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.TabStop = False
        '
        'chkArticlesNonVendusAvecStocks
        '
        resources.ApplyResources(Me.chkArticlesNonVendusAvecStocks, "chkArticlesNonVendusAvecStocks")
        Me.chkArticlesNonVendusAvecStocks.Name = "chkArticlesNonVendusAvecStocks"
        Me.tTip.SetToolTip(Me.chkArticlesNonVendusAvecStocks, resources.GetString("chkArticlesNonVendusAvecStocks.ToolTip"))
        Me.chkArticlesNonVendusAvecStocks.UseVisualStyleBackColor = True
        '
        'chkArticlesNonVendus
        '
        resources.ApplyResources(Me.chkArticlesNonVendus, "chkArticlesNonVendus")
        Me.chkArticlesNonVendus.Name = "chkArticlesNonVendus"
        Me.tTip.SetToolTip(Me.chkArticlesNonVendus, resources.GetString("chkArticlesNonVendus.ToolTip"))
        Me.chkArticlesNonVendus.UseVisualStyleBackColor = True
        '
        'lblGCFilter
        '
        resources.ApplyResources(Me.lblGCFilter, "lblGCFilter")
        Me.lblGCFilter.Name = "lblGCFilter"
        '
        'lblClients
        '
        resources.ApplyResources(Me.lblClients, "lblClients")
        Me.lblClients.Name = "lblClients"
        '
        'btClient
        '
        resources.ApplyResources(Me.btClient, "btClient")
        Me.btClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btClient.Name = "btClient"
        '
        'UcGCFilterTypeVente
        '
        resources.ApplyResources(Me.UcGCFilterTypeVente, "UcGCFilterTypeVente")
        Me.UcGCFilterTypeVente.Name = "UcGCFilterTypeVente"
        Me.UcGCFilterTypeVente.SelectedMode = Syvoza.slCommun.defs.GCFilterMode.AllGc
        '
        'dvRechStatVGC
        '
        Me.dvRechStatVGC.AllowAddNew = False
        Me.dvRechStatVGC.AllowDelete = False
        Me.dvRechStatVGC.DataSet = Me.DSRechStat
        Me.dvRechStatVGC.Sort = "idMod"
        Me.dvRechStatVGC.TableName = ""
        Me.dvRechStatVGC.TableViewName = "RechStatVGC"
        '
        'dvRechStatVArtGC
        '
        Me.dvRechStatVArtGC.AllowAddNew = False
        Me.dvRechStatVArtGC.AllowDelete = False
        Me.dvRechStatVArtGC.DataSet = Me.DSRechStat
        Me.dvRechStatVArtGC.Sort = "idArt"
        Me.dvRechStatVArtGC.TableName = ""
        Me.dvRechStatVArtGC.TableViewName = "RechStatVArtGC"
        '
        'dvRechStatVArtGCClient
        '
        Me.dvRechStatVArtGCClient.AllowAddNew = False
        Me.dvRechStatVArtGCClient.AllowDelete = False
        Me.dvRechStatVArtGCClient.DataSet = Me.DSRechStat
        Me.dvRechStatVArtGCClient.Sort = "idArt"
        Me.dvRechStatVArtGCClient.TableName = ""
        Me.dvRechStatVArtGCClient.TableViewName = "RechStatVArtGCClient"
        '
        'dvRechStatVGCClient
        '
        Me.dvRechStatVGCClient.AllowAddNew = False
        Me.dvRechStatVGCClient.AllowDelete = False
        Me.dvRechStatVGCClient.DataSet = Me.DSRechStat
        Me.dvRechStatVGCClient.Sort = "idMod"
        Me.dvRechStatVGCClient.TableName = ""
        Me.dvRechStatVGCClient.TableViewName = "RechStatVGCClient"
        '
        'btPostFilter
        '
        resources.ApplyResources(Me.btPostFilter, "btPostFilter")
        Me.btPostFilter.Name = "btPostFilter"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbGroupement
        '
        Me.cbGroupement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbGroupement, "cbGroupement")
        Me.cbGroupement.Name = "cbGroupement"
        Me.tTip.SetToolTip(Me.cbGroupement, resources.GetString("cbGroupement.ToolTip"))
        '
        'dvRechStatVArtSansVentes
        '
        Me.dvRechStatVArtSansVentes.AllowAddNew = False
        Me.dvRechStatVArtSansVentes.AllowDelete = False
        Me.dvRechStatVArtSansVentes.DataSet = Me.DSRechStat
        Me.dvRechStatVArtSansVentes.Sort = "idArt"
        Me.dvRechStatVArtSansVentes.TableName = ""
        Me.dvRechStatVArtSansVentes.TableViewName = "RechStatVArtSansVentes"
        '
        'dvRechStatVArtSansVentesAvecStocks
        '
        Me.dvRechStatVArtSansVentesAvecStocks.AllowAddNew = False
        Me.dvRechStatVArtSansVentesAvecStocks.AllowDelete = False
        Me.dvRechStatVArtSansVentesAvecStocks.DataSet = Me.DSRechStat
        Me.dvRechStatVArtSansVentesAvecStocks.Sort = "idArt"
        Me.dvRechStatVArtSansVentesAvecStocks.TableName = ""
        Me.dvRechStatVArtSansVentesAvecStocks.TableViewName = "RechStatVArtSansVentesAvecS" & _
            "tocks"
        '
        'btSelectDepots
        '
        resources.ApplyResources(Me.btSelectDepots, "btSelectDepots")
        Me.btSelectDepots.Name = "btSelectDepots"
        Me.tTip.SetToolTip(Me.btSelectDepots, resources.GetString("btSelectDepots.ToolTip"))
        Me.btSelectDepots.UseVisualStyleBackColor = True
        '
        'lblDepots
        '
        resources.ApplyResources(Me.lblDepots, "lblDepots")
        Me.lblDepots.Name = "lblDepots"
        '
        'chkStatAExcludeRetro
        '
        resources.ApplyResources(Me.chkStatAExcludeRetro, "chkStatAExcludeRetro")
        Me.chkStatAExcludeRetro.Name = "chkStatAExcludeRetro"
        Me.tTip.SetToolTip(Me.chkStatAExcludeRetro, resources.GetString("chkStatAExcludeRetro.ToolTip"))
        Me.chkStatAExcludeRetro.UseVisualStyleBackColor = True
        '
        'ucDateComSel
        '
        Me.ucDateComSel.IsReadOnly = False
        resources.ApplyResources(Me.ucDateComSel, "ucDateComSel")
        Me.ucDateComSel.Name = "ucDateComSel"
        Me.ucDateComSel.TitleBold = False
        Me.ucDateComSel.TitleText = "Période commandes:"
        Me.tTip.SetToolTip(Me.ucDateComSel, resources.GetString("ucDateComSel.ToolTip"))
        '
        'btPrepareCommande
        '
        resources.ApplyResources(Me.btPrepareCommande, "btPrepareCommande")
        Me.btPrepareCommande.Name = "btPrepareCommande"
        Me.tTip.SetToolTip(Me.btPrepareCommande, resources.GetString("btPrepareCommande.ToolTip"))
        Me.btPrepareCommande.UseVisualStyleBackColor = True
        '
        'btValidCommande
        '
        resources.ApplyResources(Me.btValidCommande, "btValidCommande")
        Me.btValidCommande.Name = "btValidCommande"
        Me.tTip.SetToolTip(Me.btValidCommande, resources.GetString("btValidCommande.ToolTip"))
        Me.btValidCommande.UseVisualStyleBackColor = True
        '
        'dvRechStatVArtUnMagToto
        '
        Me.dvRechStatVArtUnMagToto.AllowAddNew = False
        Me.dvRechStatVArtUnMagToto.AllowDelete = False
        Me.dvRechStatVArtUnMagToto.DataSet = Me.DSRechStat
        Me.dvRechStatVArtUnMagToto.Sort = "idArt"
        Me.dvRechStatVArtUnMagToto.TableName = ""
        Me.dvRechStatVArtUnMagToto.TableViewName = "RechStatVArtUnMagToto"
        '
        'dvRechStatVArtHorsGCUnMagToto
        '
        Me.dvRechStatVArtHorsGCUnMagToto.AllowAddNew = False
        Me.dvRechStatVArtHorsGCUnMagToto.AllowDelete = False
        Me.dvRechStatVArtHorsGCUnMagToto.DataSet = Me.DSRechStat
        Me.dvRechStatVArtHorsGCUnMagToto.Sort = "idArt"
        Me.dvRechStatVArtHorsGCUnMagToto.TableName = ""
        Me.dvRechStatVArtHorsGCUnMagToto.TableViewName = "RechStatVArtHorsGCUnMagToto"
        '
        'btDisposDepot
        '
        resources.ApplyResources(Me.btDisposDepot, "btDisposDepot")
        Me.btDisposDepot.Name = "btDisposDepot"
        Me.tTip.SetToolTip(Me.btDisposDepot, resources.GetString("btDisposDepot.ToolTip"))
        Me.btDisposDepot.UseVisualStyleBackColor = True
        '
        'frmStatRechercheCopyToto
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmStatRechercheCopyToto"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSZoomStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVVendeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatVVendeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatAArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVVendeurArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        CType(Me.dvRechStatVGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtGCClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVGCClient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtSansVentes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtSansVentesAvecStocks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtUnMagToto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArtHorsGCUnMagToto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
