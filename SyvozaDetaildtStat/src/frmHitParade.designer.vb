<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHitParade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHitParade))
        Me.gbCumul = New System.Windows.Forms.GroupBox()
        Me.rbCouleur = New System.Windows.Forms.RadioButton()
        Me.rbModel = New System.Windows.Forms.RadioButton()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.btFilter = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dvStatVHitParadeCouleur = New C1.Data.C1DataView()
        Me.DSStatAVHitParade = New C1.Data.C1DataSet()
        Me.dvStatVHitParade = New C1.Data.C1DataView()
        Me.dvStatAHitParade = New C1.Data.C1DataView()
        Me.dvStatAHitParadeCouleur = New C1.Data.C1DataView()
        Me.lblResume = New System.Windows.Forms.Label()
        Me.gbFilter = New System.Windows.Forms.GroupBox()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.UcGCFilter1 = New Syvoza.slCommun.ucGCFilter()
        Me.btPrintCompare = New System.Windows.Forms.Button()
        Me.dvStatVHitParadeHorsGC = New C1.Data.C1DataView()
        Me.dvStatVHitParadeCouleurHorsGC = New C1.Data.C1DataView()
        Me.gbStockALivrer = New System.Windows.Forms.GroupBox()
        Me.chkLivr = New System.Windows.Forms.CheckBox()
        Me.UcDateRangeStockLivr = New Syvoza.slCommun.ucDateRange()
        Me.dvStatVHitParadeGC = New C1.Data.C1DataView()
        Me.dvStatVHitParadeCouleurGC = New C1.Data.C1DataView()
        Me.chkExclureLesCommandesGC = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCumul.SuspendLayout()
        CType(Me.dvStatVHitParadeCouleur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStatAVHitParade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatVHitParade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatAHitParade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatAHitParadeCouleur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFilter.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.dvStatVHitParadeHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatVHitParadeCouleurHorsGC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbStockALivrer.SuspendLayout()
        CType(Me.dvStatVHitParadeGC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatVHitParadeCouleurGC, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.gbStockALivrer)
        Me.szDialog.Controls.Add(Me.btPrintCompare)
        Me.szDialog.Controls.Add(Me.gbFilter)
        Me.szDialog.Controls.Add(Me.lblResume)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblResume, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbFilter, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintCompare, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbStockALivrer, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 528)
        Me.C1StatusBar1.Size = New System.Drawing.Size(797, 23)
        '
        'gbCumul
        '
        Me.gbCumul.Controls.Add(Me.rbCouleur)
        Me.gbCumul.Controls.Add(Me.rbModel)
        Me.gbCumul.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbCumul, "gbCumul")
        Me.gbCumul.Name = "gbCumul"
        Me.gbCumul.TabStop = False
        '
        'rbCouleur
        '
        resources.ApplyResources(Me.rbCouleur, "rbCouleur")
        Me.rbCouleur.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbCouleur.Name = "rbCouleur"
        '
        'rbModel
        '
        Me.rbModel.Checked = True
        resources.ApplyResources(Me.rbModel, "rbModel")
        Me.rbModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbModel.Name = "rbModel"
        Me.rbModel.TabStop = True
        '
        'lblFilter
        '
        Me.lblFilter.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblFilter, "lblFilter")
        Me.lblFilter.Name = "lblFilter"
        '
        'ucDateSel
        '
        Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période achats:"
        '
        'btFilter
        '
        resources.ApplyResources(Me.btFilter, "btFilter")
        Me.btFilter.Name = "btFilter"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Name = "Label1"
        '
        'dvStatVHitParadeCouleur
        '
        Me.dvStatVHitParadeCouleur.AllowAddNew = False
        Me.dvStatVHitParadeCouleur.AllowDelete = False
        Me.dvStatVHitParadeCouleur.BindingContextCtrl = Me
        Me.dvStatVHitParadeCouleur.DataSet = Me.DSStatAVHitParade
        Me.dvStatVHitParadeCouleur.ReadOnly = True
        Me.dvStatVHitParadeCouleur.TableName = ""
        Me.dvStatVHitParadeCouleur.TableViewName = "CTStatVHitParadeCouleur"
        '
        'DSStatAVHitParade
        '
        Me.DSStatAVHitParade.BindingContextCtrl = Me
        Me.DSStatAVHitParade.DataLibrary = "slDataLibrary"
        Me.DSStatAVHitParade.DataLibraryUrl = ""
        Me.DSStatAVHitParade.DataSetDef = "DSStatAVHitParade"
        Me.DSStatAVHitParade.FillOnRequest = False
        Me.DSStatAVHitParade.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStatAVHitParade.Name = "DSStatAVHitParade"
        Me.DSStatAVHitParade.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStatAVHitParade.SchemaDef = Nothing
        '
        'dvStatVHitParade
        '
        Me.dvStatVHitParade.AllowAddNew = False
        Me.dvStatVHitParade.AllowDelete = False
        Me.dvStatVHitParade.BindingContextCtrl = Me
        Me.dvStatVHitParade.DataSet = Me.DSStatAVHitParade
        Me.dvStatVHitParade.ReadOnly = True
        Me.dvStatVHitParade.TableName = ""
        Me.dvStatVHitParade.TableViewName = "CTStatVHitParade"
        '
        'dvStatAHitParade
        '
        Me.dvStatAHitParade.AllowAddNew = False
        Me.dvStatAHitParade.AllowDelete = False
        Me.dvStatAHitParade.BindingContextCtrl = Me
        Me.dvStatAHitParade.DataSet = Me.DSStatAVHitParade
        Me.dvStatAHitParade.ReadOnly = True
        Me.dvStatAHitParade.TableName = ""
        Me.dvStatAHitParade.TableViewName = "CTStatAHitParade"
        '
        'dvStatAHitParadeCouleur
        '
        Me.dvStatAHitParadeCouleur.AllowAddNew = False
        Me.dvStatAHitParadeCouleur.AllowDelete = False
        Me.dvStatAHitParadeCouleur.BindingContextCtrl = Me
        Me.dvStatAHitParadeCouleur.DataSet = Me.DSStatAVHitParade
        Me.dvStatAHitParadeCouleur.ReadOnly = True
        Me.dvStatAHitParadeCouleur.TableName = ""
        Me.dvStatAHitParadeCouleur.TableViewName = "CTStatAHitParadeCouleur"
        '
        'lblResume
        '
        resources.ApplyResources(Me.lblResume, "lblResume")
        Me.lblResume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblResume.Name = "lblResume"
        '
        'gbFilter
        '
        Me.gbFilter.Controls.Add(Me.C1Sizer1)
        resources.ApplyResources(Me.gbFilter, "gbFilter")
        Me.gbFilter.Name = "gbFilter"
        Me.gbFilter.TabStop = False
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.Controls.Add(Me.UcGCFilter1)
        Me.C1Sizer1.Controls.Add(Me.ucDateSel)
        Me.C1Sizer1.Controls.Add(Me.lblFilter)
        Me.C1Sizer1.Controls.Add(Me.btFilter)
        Me.C1Sizer1.Controls.Add(Me.gbCumul)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = "92.4528301886792:False:False;" & vbTab & "98.3367983367983:False:False;"
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 0
        Me.C1Sizer1.TabStop = False
        '
        'UcGCFilter1
        '
        resources.ApplyResources(Me.UcGCFilter1, "UcGCFilter1")
        Me.UcGCFilter1.Name = "UcGCFilter1"
        Me.UcGCFilter1.SelectedMode = Syvoza.slCommun.defs.GCFilterMode.tousLesCommandes
        '
        'btPrintCompare
        '
        resources.ApplyResources(Me.btPrintCompare, "btPrintCompare")
        Me.btPrintCompare.Name = "btPrintCompare"
        '
        'dvStatVHitParadeHorsGC
        '
        Me.dvStatVHitParadeHorsGC.AllowAddNew = False
        Me.dvStatVHitParadeHorsGC.AllowDelete = False
        Me.dvStatVHitParadeHorsGC.BindingContextCtrl = Me
        Me.dvStatVHitParadeHorsGC.DataSet = Me.DSStatAVHitParade
        Me.dvStatVHitParadeHorsGC.ReadOnly = True
        Me.dvStatVHitParadeHorsGC.TableName = ""
        Me.dvStatVHitParadeHorsGC.TableViewName = "CTStatVHitParadeHorsGC"
        '
        'dvStatVHitParadeCouleurHorsGC
        '
        Me.dvStatVHitParadeCouleurHorsGC.AllowAddNew = False
        Me.dvStatVHitParadeCouleurHorsGC.AllowDelete = False
        Me.dvStatVHitParadeCouleurHorsGC.BindingContextCtrl = Me
        Me.dvStatVHitParadeCouleurHorsGC.DataSet = Me.DSStatAVHitParade
        Me.dvStatVHitParadeCouleurHorsGC.ReadOnly = True
        Me.dvStatVHitParadeCouleurHorsGC.TableName = ""
        Me.dvStatVHitParadeCouleurHorsGC.TableViewName = "CTStatVHitParadeCouleurHorsGC"
        '
        'gbStockALivrer
        '
        Me.gbStockALivrer.Controls.Add(Me.chkExclureLesCommandesGC)
        Me.gbStockALivrer.Controls.Add(Me.chkLivr)
        Me.gbStockALivrer.Controls.Add(Me.UcDateRangeStockLivr)
        resources.ApplyResources(Me.gbStockALivrer, "gbStockALivrer")
        Me.gbStockALivrer.Name = "gbStockALivrer"
        Me.gbStockALivrer.TabStop = False
        '
        'chkLivr
        '
        resources.ApplyResources(Me.chkLivr, "chkLivr")
        Me.chkLivr.Name = "chkLivr"
        Me.tTip.SetToolTip(Me.chkLivr, resources.GetString("chkLivr.ToolTip"))
        '
        'UcDateRangeStockLivr
        '
        Me.UcDateRangeStockLivr.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.UcDateRangeStockLivr, "UcDateRangeStockLivr")
        Me.UcDateRangeStockLivr.Name = "UcDateRangeStockLivr"
        Me.UcDateRangeStockLivr.TitleBold = False
        Me.UcDateRangeStockLivr.TitleText = "&Période bons:"
        '
        'dvStatVHitParadeGC
        '
        Me.dvStatVHitParadeGC.AllowAddNew = False
        Me.dvStatVHitParadeGC.AllowDelete = False
        Me.dvStatVHitParadeGC.BindingContextCtrl = Me
        Me.dvStatVHitParadeGC.DataSet = Me.DSStatAVHitParade
        Me.dvStatVHitParadeGC.ReadOnly = True
        Me.dvStatVHitParadeGC.TableName = ""
        Me.dvStatVHitParadeGC.TableViewName = "CTStatVHitParadeGC"
        '
        'dvStatVHitParadeCouleurGC
        '
        Me.dvStatVHitParadeCouleurGC.AllowAddNew = False
        Me.dvStatVHitParadeCouleurGC.AllowDelete = False
        Me.dvStatVHitParadeCouleurGC.BindingContextCtrl = Me
        Me.dvStatVHitParadeCouleurGC.DataSet = Me.DSStatAVHitParade
        Me.dvStatVHitParadeCouleurGC.ReadOnly = True
        Me.dvStatVHitParadeCouleurGC.TableName = ""
        Me.dvStatVHitParadeCouleurGC.TableViewName = "CTStatVHitParadeCouleurGC"
        '
        'chkExclureLesCommandesGC
        '
        resources.ApplyResources(Me.chkExclureLesCommandesGC, "chkExclureLesCommandesGC")
        Me.chkExclureLesCommandesGC.Name = "chkExclureLesCommandesGC"
        Me.chkExclureLesCommandesGC.UseVisualStyleBackColor = True
        '
        'frmHitParade
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmHitParade"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCumul.ResumeLayout(False)
        CType(Me.dvStatVHitParadeCouleur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStatAVHitParade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatVHitParade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatAHitParade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatAHitParadeCouleur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFilter.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.dvStatVHitParadeHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatVHitParadeCouleurHorsGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbStockALivrer.ResumeLayout(False)
        Me.gbStockALivrer.PerformLayout()
        CType(Me.dvStatVHitParadeGC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatVHitParadeCouleurGC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents rbCouleur As System.Windows.Forms.RadioButton
    Friend WithEvents rbModel As System.Windows.Forms.RadioButton
    Friend WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    Friend WithEvents btFilter As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dvStatVHitParadeCouleur As C1.Data.C1DataView
    Friend WithEvents DSStatAVHitParade As C1.Data.C1DataSet
    Friend WithEvents dvStatVHitParade As C1.Data.C1DataView
    Friend WithEvents dvStatAHitParade As C1.Data.C1DataView
    Friend WithEvents dvStatAHitParadeCouleur As C1.Data.C1DataView
    Friend WithEvents lblResume As System.Windows.Forms.Label
    Friend WithEvents gbCumul As System.Windows.Forms.GroupBox
    Friend WithEvents gbFilter As System.Windows.Forms.GroupBox
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents dvStatVHitParadeHorsGC As C1.Data.C1DataView
    Friend WithEvents dvStatVHitParadeCouleurHorsGC As C1.Data.C1DataView
    Friend WithEvents gbStockALivrer As System.Windows.Forms.GroupBox
    Friend WithEvents UcDateRangeStockLivr As Syvoza.slCommun.ucDateRange
    Friend WithEvents chkLivr As System.Windows.Forms.CheckBox
    Friend WithEvents btPrintCompare As System.Windows.Forms.Button
    Friend WithEvents UcGCFilter1 As Syvoza.slCommun.ucGCFilter
    Friend WithEvents dvStatVHitParadeGC As C1.Data.C1DataView
    Friend WithEvents dvStatVHitParadeCouleurGC As C1.Data.C1DataView
    Friend WithEvents chkExclureLesCommandesGC As System.Windows.Forms.CheckBox
End Class
