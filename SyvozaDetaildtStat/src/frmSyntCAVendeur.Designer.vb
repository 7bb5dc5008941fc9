<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyntCAVendeur
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gbTypeVente As System.Windows.Forms.GroupBox
    Friend WithEvents rbVentes As System.Windows.Forms.RadioButton
    Friend WithEvents rbReel As System.Windows.Forms.RadioButton
    Friend WithEvents DSSynthCAVendeur As C1.Data.C1DataSet
    Friend WithEvents dvSynthCAVendeur As C1.Data.C1DataView
    Friend WithEvents chkAfficherUniquementLesVendeursActifs As CheckBox
    Protected WithEvents ucDateSel As Syvoza.slCommun.ucDateRange
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyntCAVendeur))
        Me.gbTypeVente = New System.Windows.Forms.GroupBox()
        Me.rbVentes = New System.Windows.Forms.RadioButton()
        Me.rbReel = New System.Windows.Forms.RadioButton()
        Me.ucDateSel = New Syvoza.slCommun.ucDateRange()
        Me.DSSynthCAVendeur = New C1.Data.C1DataSet()
        Me.dvSynthCAVendeur = New C1.Data.C1DataView()
        Me.chkAfficherUniquementLesVendeursActifs = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbTypeVente.SuspendLayout()
        CType(Me.DSSynthCAVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvSynthCAVendeur, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Tree.Style = CType(0, C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = CType(0, C1.Win.C1Sizer.AutoSizeEnum)
        Me.szDialog.Controls.Add(Me.chkAfficherUniquementLesVendeursActifs)
        Me.szDialog.Controls.Add(Me.gbTypeVente)
        Me.szDialog.Controls.Add(Me.ucDateSel)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDateSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbTypeVente, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkAfficherUniquementLesVendeursActifs, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'gbTypeVente
        '
        Me.gbTypeVente.Controls.Add(Me.rbVentes)
        Me.gbTypeVente.Controls.Add(Me.rbReel)
        Me.gbTypeVente.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbTypeVente, "gbTypeVente")
        Me.gbTypeVente.Name = "gbTypeVente"
        Me.gbTypeVente.TabStop = False
        '
        'rbVentes
        '
        resources.ApplyResources(Me.rbVentes, "rbVentes")
        Me.rbVentes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbVentes.Name = "rbVentes"
        '
        'rbReel
        '
        Me.rbReel.Checked = True
        resources.ApplyResources(Me.rbReel, "rbReel")
        Me.rbReel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbReel.Name = "rbReel"
        Me.rbReel.TabStop = True
        '
        'ucDateSel
        '
        Me.ucDateSel.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucDateSel, "ucDateSel")
        Me.ucDateSel.Name = "ucDateSel"
        Me.ucDateSel.TitleBold = False
        Me.ucDateSel.TitleText = "&Période:"
        '
        'DSSynthCAVendeur
        '
        Me.DSSynthCAVendeur.BindingContextCtrl = Me
        Me.DSSynthCAVendeur.DataLibrary = "slDataLibrary"
        Me.DSSynthCAVendeur.DataLibraryUrl = ""
        Me.DSSynthCAVendeur.DataSetDef = "DSStatSyntheseCAVendeur"
        Me.DSSynthCAVendeur.FillOnRequest = False
        Me.DSSynthCAVendeur.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSSynthCAVendeur.Name = "DSSynthCAVendeur"
        Me.DSSynthCAVendeur.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSSynthCAVendeur.SchemaDef = Nothing
        '
        'dvSynthCAVendeur
        '
        Me.dvSynthCAVendeur.BindingContextCtrl = Me
        Me.dvSynthCAVendeur.DataSet = Me.DSSynthCAVendeur
        Me.dvSynthCAVendeur.TableName = ""
        Me.dvSynthCAVendeur.TableViewName = "StatSyntheseCAVendeur"
        '
        'chkAfficherUniquementLesVendeursActifs
        '
        resources.ApplyResources(Me.chkAfficherUniquementLesVendeursActifs, "chkAfficherUniquementLesVendeursActifs")
        Me.chkAfficherUniquementLesVendeursActifs.Name = "chkAfficherUniquementLesVendeursActifs"
        Me.chkAfficherUniquementLesVendeursActifs.UseVisualStyleBackColor = True
        '
        'frmSyntCAVendeur
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmSyntCAVendeur"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbTypeVente.ResumeLayout(False)
        CType(Me.DSSynthCAVendeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvSynthCAVendeur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
