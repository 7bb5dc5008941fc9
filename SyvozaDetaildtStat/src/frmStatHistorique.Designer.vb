<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatHistorique
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatHistorique))
        Me.gbGroup = New System.Windows.Forms.GroupBox()
        Me.rbMois = New System.Windows.Forms.RadioButton()
        Me.rbSem = New System.Windows.Forms.RadioButton()
        Me.rbJour = New System.Windows.Forms.RadioButton()
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.btGraph = New System.Windows.Forms.Button()
        Me.DSStatAVHist = New C1.Data.C1DataSet()
        Me.dvStatHistAchatArt = New C1.Data.C1DataView()
        Me.dvStatHistVente = New C1.Data.C1DataView()
        Me.dvStatHistVenteArt = New C1.Data.C1DataView()
        Me.Err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.dvStatHistAchat = New C1.Data.C1DataView()
        Me.dvStatHistVenteHorsGC = New C1.Data.C1DataView()
        Me.dvStatHistVenteArtHorsGC = New C1.Data.C1DataView()
        Me.dvStatHistVenteGC = New C1.Data.C1DataView()
        Me.dvStatHistVenteArtGC = New C1.Data.C1DataView()
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.UcGCFilter1 = New Syvoza.slCommun.ucGCFilter()
        Me.chkHideEmptyLines = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGroup.SuspendLayout()
        CType(Me.DSStatAVHist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistAchatArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistVente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistVenteArt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Err, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistAchat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistVenteHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistVenteArtHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistVenteGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatHistVenteArtGC, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Tree.Column = CType(0, Short)
        Me.fgResult.Tree.Style = CType(0, C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.asNone
        Me.szDialog.Controls.Add(Me.chkHideEmptyLines)
        Me.szDialog.Controls.Add(Me.UcGCFilter1)
        Me.szDialog.Controls.Add(Me.btGraph)
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.Controls.Add(Me.gbGroup)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbGroup, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btGraph, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcGCFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkHideEmptyLines, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 486)
        Me.C1StatusBar1.Size = New System.Drawing.Size(861, 23)
        '
        'stBarMenu
        '
        resources.ApplyResources(Me.stBarMenu, "stBarMenu")
        '
        'gbGroup
        '
        Me.gbGroup.Controls.Add(Me.rbMois)
        Me.gbGroup.Controls.Add(Me.rbSem)
        Me.gbGroup.Controls.Add(Me.rbJour)
        Me.gbGroup.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbGroup, "gbGroup")
        Me.gbGroup.Name = "gbGroup"
        Me.gbGroup.TabStop = False
        '
        'rbMois
        '
        Me.rbMois.Checked = True
        resources.ApplyResources(Me.rbMois, "rbMois")
        Me.rbMois.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbMois.Name = "rbMois"
        Me.rbMois.TabStop = True
        '
        'rbSem
        '
        resources.ApplyResources(Me.rbSem, "rbSem")
        Me.rbSem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbSem.Name = "rbSem"
        Me.rbSem.TabStop = True
        '
        'rbJour
        '
        resources.ApplyResources(Me.rbJour, "rbJour")
        Me.rbJour.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbJour.Name = "rbJour"
        '
        'ucDateSel
        '
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'btGraph
        '
        resources.ApplyResources(Me.btGraph, "btGraph")
        Me.btGraph.Name = "btGraph"
        '
        'DSStatAVHist
        '
        Me.DSStatAVHist.BindingContextCtrl = Me
        Me.DSStatAVHist.DataLibrary = "slDataLibrary"
        Me.DSStatAVHist.DataLibraryUrl = ""
        Me.DSStatAVHist.DataSetDef = "DSStatAVHist"
        Me.DSStatAVHist.FillOnRequest = False
        Me.DSStatAVHist.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStatAVHist.Name = "DSStatAVHist"
        Me.DSStatAVHist.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStatAVHist.SchemaDef = Nothing
        '
        'dvStatHistAchatArt
        '
        Me.dvStatHistAchatArt.AllowAddNew = False
        Me.dvStatHistAchatArt.AllowDelete = False
        Me.dvStatHistAchatArt.BindingContextCtrl = Me
        Me.dvStatHistAchatArt.DataSet = Me.DSStatAVHist
        Me.dvStatHistAchatArt.ReadOnly = True
        Me.dvStatHistAchatArt.TableName = "StatHistAchatArt"
        Me.dvStatHistAchatArt.TableViewName = ""
        '
        'dvStatHistVente
        '
        Me.dvStatHistVente.AllowAddNew = False
        Me.dvStatHistVente.AllowDelete = False
        Me.dvStatHistVente.BindingContextCtrl = Me
        Me.dvStatHistVente.DataSet = Me.DSStatAVHist
        Me.dvStatHistVente.ReadOnly = True
        Me.dvStatHistVente.TableName = "StatHistVente"
        Me.dvStatHistVente.TableViewName = ""
        '
        'dvStatHistVenteArt
        '
        Me.dvStatHistVenteArt.AllowAddNew = False
        Me.dvStatHistVenteArt.AllowDelete = False
        Me.dvStatHistVenteArt.BindingContextCtrl = Me
        Me.dvStatHistVenteArt.DataSet = Me.DSStatAVHist
        Me.dvStatHistVenteArt.ReadOnly = True
        Me.dvStatHistVenteArt.TableName = "StatHistVenteArt"
        Me.dvStatHistVenteArt.TableViewName = ""
        '
        'Err
        '
        Me.Err.ContainerControl = Me
        '
        'dvStatHistAchat
        '
        Me.dvStatHistAchat.AllowAddNew = False
        Me.dvStatHistAchat.AllowDelete = False
        Me.dvStatHistAchat.BindingContextCtrl = Me
        Me.dvStatHistAchat.DataSet = Me.DSStatAVHist
        Me.dvStatHistAchat.ReadOnly = True
        Me.dvStatHistAchat.TableName = "StatHistAchat"
        Me.dvStatHistAchat.TableViewName = ""
        '
        'dvStatHistVenteHorsGC
        '
        Me.dvStatHistVenteHorsGC.AllowAddNew = False
        Me.dvStatHistVenteHorsGC.AllowDelete = False
        Me.dvStatHistVenteHorsGC.BindingContextCtrl = Me
        Me.dvStatHistVenteHorsGC.DataSet = Me.DSStatAVHist
        Me.dvStatHistVenteHorsGC.ReadOnly = True
        Me.dvStatHistVenteHorsGC.TableName = "StatHistVenteHorsGC"
        Me.dvStatHistVenteHorsGC.TableViewName = ""
        '
        'dvStatHistVenteArtHorsGC
        '
        Me.dvStatHistVenteArtHorsGC.AllowAddNew = False
        Me.dvStatHistVenteArtHorsGC.AllowDelete = False
        Me.dvStatHistVenteArtHorsGC.BindingContextCtrl = Me
        Me.dvStatHistVenteArtHorsGC.DataSet = Me.DSStatAVHist
        Me.dvStatHistVenteArtHorsGC.ReadOnly = True
        Me.dvStatHistVenteArtHorsGC.TableName = "StatHistVenteArtHorsGC"
        Me.dvStatHistVenteArtHorsGC.TableViewName = ""
        '
        'dvStatHistVenteGC
        '
        Me.dvStatHistVenteGC.AllowAddNew = False
        Me.dvStatHistVenteGC.AllowDelete = False
        Me.dvStatHistVenteGC.BindingContextCtrl = Me
        Me.dvStatHistVenteGC.DataSet = Me.DSStatAVHist
        Me.dvStatHistVenteGC.ReadOnly = True
        Me.dvStatHistVenteGC.TableName = "StatHistVenteGC"
        Me.dvStatHistVenteGC.TableViewName = ""
        '
        'dvStatHistVenteArtGC
        '
        Me.dvStatHistVenteArtGC.AllowAddNew = False
        Me.dvStatHistVenteArtGC.AllowDelete = False
        Me.dvStatHistVenteArtGC.BindingContextCtrl = Me
        Me.dvStatHistVenteArtGC.DataSet = Me.DSStatAVHist
        Me.dvStatHistVenteArtGC.ReadOnly = True
        Me.dvStatHistVenteArtGC.TableName = "StatHistVenteArtGC"
        Me.dvStatHistVenteArtGC.TableViewName = ""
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
        'UcGCFilter1
        '
        resources.ApplyResources(Me.UcGCFilter1, "UcGCFilter1")
        Me.UcGCFilter1.Name = "UcGCFilter1"
        Me.UcGCFilter1.SelectedMode = Syvoza.slCommun.defs.GCFilterMode.All_mode
        '
        'chkHideEmptyLines
        '
        resources.ApplyResources(Me.chkHideEmptyLines, "chkHideEmptyLines")
        Me.chkHideEmptyLines.Name = "chkHideEmptyLines"
        Me.chkHideEmptyLines.UseVisualStyleBackColor = True
        '
        'frmStatHistorique
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmStatHistorique"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGroup.ResumeLayout(False)
        CType(Me.DSStatAVHist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistAchatArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistVente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistVenteArt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Err, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistAchat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistVenteHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistVenteArtHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistVenteGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatHistVenteArtGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UcProdFilter1 As Syvoza.slStVt.ucBaseProdFilter
    Friend WithEvents gbGroup As System.Windows.Forms.GroupBox
    Friend WithEvents rbMois As System.Windows.Forms.RadioButton
    Friend WithEvents rbSem As System.Windows.Forms.RadioButton
    Friend WithEvents rbJour As System.Windows.Forms.RadioButton
    Friend WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Friend WithEvents btGraph As System.Windows.Forms.Button
    Friend WithEvents DSStatAVHist As C1.Data.C1DataSet
    Friend WithEvents dvStatHistAchatArt As C1.Data.C1DataView
    Friend WithEvents dvStatHistVente As C1.Data.C1DataView
    Friend WithEvents dvStatHistVenteArt As C1.Data.C1DataView
    Friend WithEvents Err As System.Windows.Forms.ErrorProvider
    Friend WithEvents dvStatHistVenteHorsGC As C1.Data.C1DataView
    Friend WithEvents dvStatHistVenteArtHorsGC As C1.Data.C1DataView
    Friend WithEvents dvStatHistAchat As C1.Data.C1DataView
    Friend WithEvents UcGCFilter1 As Syvoza.slCommun.ucGCFilter
    Friend WithEvents dvStatHistVenteGC As C1.Data.C1DataView
    Friend WithEvents dvStatHistVenteArtGC As C1.Data.C1DataView
    Friend WithEvents chkHideEmptyLines As CheckBox
End Class
