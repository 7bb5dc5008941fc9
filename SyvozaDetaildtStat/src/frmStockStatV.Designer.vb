Imports System.ComponentModel
Imports System.Resources
Imports C1.Data

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmStockStatV
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur de formulaires Windows
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(frmStockStatV))
        Me.chkDisplayStockZero = New System.Windows.Forms.CheckBox()
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.DSStockArt = New C1.Data.C1DataSet()
        Me.dvArt = New C1.Data.C1DataView()
        Me.dvRechStock = New C1.Data.C1DataView()
        Me.ucDateVSel = New Syvoza.slCommun.ucDateRange()
        Me.DSRechStockStatV = New C1.Data.C1DataSet()
        Me.dvRechStockStatV = New C1.Data.C1DataView()
        Me.chkNoCumul = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStockArt, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvArt, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStock, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechStockStatV, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStockStatV, ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = CType((((C1.Win.C1FlexGrid.TreeStyleFlags.Lines Or C1.Win.C1FlexGrid.TreeStyleFlags.Symbols) _
                    Or C1.Win.C1FlexGrid.TreeStyleFlags.LightLines) _
                    Or C1.Win.C1FlexGrid.TreeStyleFlags.SymbolsLeaf), C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkNoCumul)
        Me.szDialog.Controls.Add(Me.ucDateVSel)
        Me.szDialog.Controls.Add(Me.chkDisplayStockZero)
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.MinimumSize = New System.Drawing.Size(889, 524)
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.SplitterWidth = 2
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkDisplayStockZero, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateVSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkNoCumul, 0)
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
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 524)
        Me.C1StatusBar1.Size = New System.Drawing.Size(889, 23)
        '
        'chkDisplayStockZero
        '
        Me.chkDisplayStockZero.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayStockZero, "chkDisplayStockZero")
        Me.chkDisplayStockZero.Name = "chkDisplayStockZero"
        Me.tTip.SetToolTip(Me.chkDisplayStockZero, resources.GetString("chkDisplayStockZero.ToolTip"))
        '
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = False
        Me.UcProdFilter1.AllowZeroBarCode = False
        Me.UcProdFilter1.idCat = CType(-1, Long)
        Me.UcProdFilter1.idCrit = CType(-1, Long)
        Me.UcProdFilter1.idFourn = CType(-1, Long)
        Me.UcProdFilter1.idMod = CType(-1, Long)
        Me.UcProdFilter1.idSCat = CType(-1, Long)
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'DSStockArt
        '
        Me.DSStockArt.DataLibrary = "slDataLibrary"
        Me.DSStockArt.DataLibraryUrl = ""
        Me.DSStockArt.DataSetDef = "DSStockArt"
        Me.DSStockArt.FillOnRequest = False
        Me.DSStockArt.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStockArt.Name = "DSStockArt"
        Me.DSStockArt.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStockArt.SchemaDef = Nothing
        '
        'dvArt
        '
        Me.dvArt.AllowAddNew = False
        Me.dvArt.AllowDelete = False
        Me.dvArt.DataSet = Me.DSStockArt
        Me.dvArt.ReadOnly = True
        Me.dvArt.TableName = ""
        Me.dvArt.TableViewName = "RechArt"
        '
        'dvRechStock
        '
        Me.dvRechStock.AllowAddNew = False
        Me.dvRechStock.AllowDelete = False
        Me.dvRechStock.DataSet = Me.DSStockArt
        Me.dvRechStock.ReadOnly = True
        Me.dvRechStock.TableName = ""
        Me.dvRechStock.TableViewName = "RechStock"
        '
        'ucDateVSel
        '
        Me.ucDateVSel.IsReadOnly = False
        resources.ApplyResources(Me.ucDateVSel, "ucDateVSel")
        Me.ucDateVSel.Name = "ucDateVSel"
        Me.ucDateVSel.TitleBold = False
        Me.ucDateVSel.TitleText = "Période &vente:"
        '
        'DSRechStockStatV
        '
        Me.DSRechStockStatV.DataLibrary = "slDataLibrary"
        Me.DSRechStockStatV.DataLibraryUrl = ""
        Me.DSRechStockStatV.DataSetDef = "DSRechStockStatV"
        Me.DSRechStockStatV.EnforceConstraints = False
        Me.DSRechStockStatV.FillOnRequest = False
        Me.DSRechStockStatV.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechStockStatV.Name = "DSRechStockStatV"
        Me.DSRechStockStatV.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechStockStatV.SchemaDef = Nothing
        '
        'dvRechStockStatV
        '
        Me.dvRechStockStatV.AllowAddNew = False
        Me.dvRechStockStatV.AllowDelete = False
        Me.dvRechStockStatV.DataSet = Me.DSRechStockStatV
        Me.dvRechStockStatV.TableName = ""
        Me.dvRechStockStatV.TableViewName = ""
        '
        'chkNoCumul
        '
        resources.ApplyResources(Me.chkNoCumul, "chkNoCumul")
        Me.chkNoCumul.Name = "chkNoCumul"
        Me.tTip.SetToolTip(Me.chkNoCumul, resources.GetString("chkNoCumul.ToolTip"))
        Me.chkNoCumul.UseVisualStyleBackColor = True
        '
        'frmStockStatV
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmStockStatV"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStockArt, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvArt, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStock, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechStockStatV, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStockStatV, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkDisplayStockZero As CheckBox
    Friend WithEvents UcProdFilter1 As slStVt.ucBaseProdFilter
    Friend WithEvents DSStockArt As C1DataSet
    Friend WithEvents dvArt As C1DataView
    Friend WithEvents dvRechStock As C1DataView
    Friend WithEvents ucDateVSel As slCommun.ucDateRange
    Friend WithEvents DSRechStockStatV As C1DataSet
    Friend WithEvents dvRechStockStatV As C1DataView
    Friend WithEvents chkNoCumul As CheckBox
End Class
