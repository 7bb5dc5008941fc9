<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatArticlesSpeciaux
    Inherits slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatArticlesSpeciaux))
        Me.btVendeur = New System.Windows.Forms.Button()
        Me.lblVendeur = New System.Windows.Forms.Label()
        Me.ucDateVSel = New Syvoza.slCommun.ucDateRange()
        Me.DSRechStatArticleSpecial = New C1.Data.C1DataSet()
        Me.dvRechStatVArticleSpecial = New C1.Data.C1DataView()
        Me.dvRechStatVVendeurArticleSpecial = New C1.Data.C1DataView()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechStatArticleSpecial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVArticleSpecial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechStatVVendeurArticleSpecial, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.szDialog.Controls.Add(Me.ucDateVSel)
        Me.szDialog.Controls.Add(Me.lblVendeur)
        Me.szDialog.Controls.Add(Me.btVendeur)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btVendeur, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblVendeur, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateVSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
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
        'ucDateVSel
        '
        resources.ApplyResources(Me.ucDateVSel, "ucDateVSel")
        Me.ucDateVSel.Name = "ucDateVSel"
        Me.ucDateVSel.TitleBold = False
        Me.ucDateVSel.TitleText = "Période &vente:"
        '
        'DSRechStatArticleSpecial
        '
        Me.DSRechStatArticleSpecial.DataLibrary = "slDataLibrary"
        Me.DSRechStatArticleSpecial.DataLibraryUrl = ""
        Me.DSRechStatArticleSpecial.DataSetDef = "DSRechStatArticleSpecial"
        Me.DSRechStatArticleSpecial.EnforceConstraints = False
        Me.DSRechStatArticleSpecial.FillOnRequest = False
        Me.DSRechStatArticleSpecial.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechStatArticleSpecial.Name = "DSRechStatArticleSpecial"
        Me.DSRechStatArticleSpecial.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechStatArticleSpecial.SchemaDef = Nothing
        '
        'dvRechStatVArticleSpecial
        '
        Me.dvRechStatVArticleSpecial.AllowAddNew = False
        Me.dvRechStatVArticleSpecial.AllowDelete = False
        Me.dvRechStatVArticleSpecial.DataSet = Me.DSRechStatArticleSpecial
        Me.dvRechStatVArticleSpecial.TableName = ""
        Me.dvRechStatVArticleSpecial.TableViewName = "RechStatVArtSpecial"
        '
        'dvRechStatVVendeurArticleSpecial
        '
        Me.dvRechStatVVendeurArticleSpecial.AllowAddNew = False
        Me.dvRechStatVVendeurArticleSpecial.AllowDelete = False
        Me.dvRechStatVVendeurArticleSpecial.DataSet = Me.DSRechStatArticleSpecial
        Me.dvRechStatVVendeurArticleSpecial.TableName = ""
        Me.dvRechStatVVendeurArticleSpecial.TableViewName = "RechStatVVendeurArticleSpecial"
        '
        'frmStatArticlesSpeciaux
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmStatArticlesSpeciaux"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechStatArticleSpecial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVArticleSpecial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechStatVVendeurArticleSpecial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btVendeur As System.Windows.Forms.Button
    Friend WithEvents lblVendeur As System.Windows.Forms.Label
    Friend WithEvents ucDateVSel As slCommun.ucDateRange
    Friend WithEvents DSRechStatArticleSpecial As C1.Data.C1DataSet
    Friend WithEvents dvRechStatVArticleSpecial As C1.Data.C1DataView
    Friend WithEvents dvRechStatVVendeurArticleSpecial As C1.Data.C1DataView
End Class
