Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

Partial Public Class frmStatRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose call; when disposing
            ' is False the call comes from finalization and must not touch other managed
            ' objects.
            If disposing AndAlso components IsNot Nothing Then
                ' InitializeComponent never assigns components, so this Nothing test keeps the
                ' call from running on a container that was never created.
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form always releases its own resources, even if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRecherche))
        Me.ucDateVSel = New Syvoza.slCommun.ucDateRange()
        Me.ucDateASel = New Syvoza.slCommun.ucDateRange()
        Me.chkNoCumul = New System.Windows.Forms.CheckBox()
        Me.btVendeur = New System.Windows.Forms.Button()
        Me.lblVendeur = New System.Windows.Forms.Label()
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.btPrintDetail = New System.Windows.Forms.Button()
        Me.DSRechStat = New C1.Data.C1DataSet()
        Me.dvZoomStatV = New C1.Data.C1DataView()
        Me.DSZoomStat = New C1.Data.C1DataSet()
        Me.dvZoomStock = New C1.Data.C1DataView()
        Me.dvZoomStatVVendeur = New C1.Data.C1DataView()
        Me.dvZoomStatA = New C1.Data.C1DataView()
        Me.gbOptions = New System.Windows.Forms.GroupBox()
        Me.chkArticlesNonVendusAvecStocks = New System.Windows.Forms.CheckBox()
        Me.chkArticlesNonVendus = New System.Windows.Forms.CheckBox()
        Me.lblGCFilter = New System.Windows.Forms.Label()
        Me.lblClients = New System.Windows.Forms.Label()
        Me.btClient = New System.Windows.Forms.Button()
        Me.UcGCFilter1 = New Syvoza.slCommun.ucGCFilter()
        Me.btPostFilter = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbGroupement = New System.Windows.Forms.ComboBox()
        Me.chkDetailMag = New System.Windows.Forms.CheckBox()
        Me.dvRechStat = New C1.Data.C1DataView()
        Me.chkStatAExcludeRetro = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSZoomStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatVVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvZoomStatA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOptions.SuspendLayout()
        CType(Me.dvRechStat, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.ControlPreferredClientSize
        Me.szDialog.Controls.Add(Me.chkStatAExcludeRetro)
        Me.szDialog.Controls.Add(Me.chkDetailMag)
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
        Me.szDialog.Controls.SetChildIndex(Me.chkDetailMag, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkStatAExcludeRetro, 0)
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
        Me.C1StatusBar1.Size = New System.Drawing.Size(1016, 23)
        '
        'ucDateVSel
        '
        Me.ucDateVSel.IsReadOnly = False
        Me.ucDateVSel.IsValid = True
        resources.ApplyResources(Me.ucDateVSel, "ucDateVSel")
        Me.ucDateVSel.Name = "ucDateVSel"
        Me.ucDateVSel.TitleBold = False
        Me.ucDateVSel.TitleText = "Période &vente:"
        '
        'ucDateASel
        '
        Me.ucDateASel.IsReadOnly = False
        Me.ucDateASel.IsValid = True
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
        'dvZoomStatVVendeur
        '
        Me.dvZoomStatVVendeur.AllowAddNew = False
        Me.dvZoomStatVVendeur.AllowDelete = False
        Me.dvZoomStatVVendeur.DataSet = Me.DSZoomStat
        Me.dvZoomStatVVendeur.Sort = "idMod, idMag, idCoul, idTail, idLong"
        Me.dvZoomStatVVendeur.TableName = ""
        Me.dvZoomStatVVendeur.TableViewName = "ZoomStatVVendeur"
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
        Me.gbOptions.Controls.Add(Me.UcGCFilter1)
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
        'UcGCFilter1
        '
        resources.ApplyResources(Me.UcGCFilter1, "UcGCFilter1")
        Me.UcGCFilter1.Name = "UcGCFilter1"
        Me.UcGCFilter1.SelectedMode = Syvoza.slCommun.defs.GCFilterMode.Gamme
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
        'chkDetailMag
        '
        resources.ApplyResources(Me.chkDetailMag, "chkDetailMag")
        Me.chkDetailMag.Name = "chkDetailMag"
        Me.tTip.SetToolTip(Me.chkDetailMag, resources.GetString("chkDetailMag.ToolTip"))
        Me.chkDetailMag.UseVisualStyleBackColor = True
        '
        'dvRechStat
        '
        Me.dvRechStat.AllowAddNew = False
        Me.dvRechStat.AllowDelete = False
        Me.dvRechStat.DataSet = Me.DSRechStat
        Me.dvRechStat.TableName = ""
        Me.dvRechStat.TableViewName = ""
        '
        'chkStatAExcludeRetro
        '
        resources.ApplyResources(Me.chkStatAExcludeRetro, "chkStatAExcludeRetro")
        Me.chkStatAExcludeRetro.Name = "chkStatAExcludeRetro"
        Me.tTip.SetToolTip(Me.chkStatAExcludeRetro, resources.GetString("chkStatAExcludeRetro.ToolTip"))
        Me.chkStatAExcludeRetro.UseVisualStyleBackColor = True
        '
        'frmStatRecherche
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmStatRecherche"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSZoomStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatVVendeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvZoomStatA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        CType(Me.dvRechStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' These fields are WithEvents so that Handles clauses in this class can attach to the
    ''' controls that InitializeComponent assigns; renaming a field breaks those bindings.
    ''' </summary>
    Friend WithEvents ucDateVSel As Syvoza.slCommun.ucDateRange
    ''' <summary>
    ''' Paired with ucDateVSel: both ranges start editable and valid, one titled for the sales
    ''' period and this one for purchases, with &amp; marking each title's access key.
    ''' </summary>
    Friend WithEvents ucDateASel As Syvoza.slCommun.ucDateRange
    Friend WithEvents chkNoCumul As System.Windows.Forms.CheckBox
    Friend WithEvents btVendeur As System.Windows.Forms.Button
    Friend WithEvents lblVendeur As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts with idCat, idCrit, idFourn, idMod and idSCat at -1, and accepts barcodes, including
    ''' zero barcodes.
    ''' </summary>
    Friend WithEvents UcProdFilter1 As Syvoza.slStVt.ucBaseProdFilter
    Friend WithEvents btPrintDetail As System.Windows.Forms.Button
    ''' <summary>
    ''' Built from the slDataLibrary definition of the same name with French locale, no constraint
    ''' enforcement and FillOnRequest off; dvRechStat reads it with no table view chosen at design
    ''' time.
    ''' </summary>
    Friend WithEvents DSRechStat As C1.Data.C1DataSet

    ''' <summary>
    ''' All four zoom views read DSZoomStat; dvZoomStatV, dvZoomStatVVendeur and dvZoomStatA sort by
    ''' idMod, idMag, idCoul, idTail, idLong, while dvZoomStock has no sort.
    ''' </summary>
    Private _currentZoomDv As C1.Data.C1DataView
    Private _idModPrint As Integer

    Private _SearchCancel As Boolean

End Class
