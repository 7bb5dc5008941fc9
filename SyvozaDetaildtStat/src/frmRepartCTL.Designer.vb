Partial Class frmRepartCTL
    Inherits slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents UcProdFilter1 As slStVt.ucBaseProdFilter
    Friend WithEvents ucElemSel As slCommun.ucBaseElemSel
    Friend WithEvents ucCTLStat1 As ucCTLStat
    Friend WithEvents ucDateVSel As slCommun.ucDateRange
    Friend WithEvents ucDateASel As slCommun.ucDateRange
    Protected Friend WithEvents btPrint As System.Windows.Forms.Button
    Protected Friend WithEvents lblNoResult As System.Windows.Forms.Label
    Protected Friend WithEvents btSearch As System.Windows.Forms.Button
    Protected Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btChangeDisplayMode As System.Windows.Forms.Button
    Friend WithEvents UcDetStatArt1 As ucDetStatArt
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents pnlResult As System.Windows.Forms.Panel
    Friend WithEvents szFilter As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents szResult As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents szMain As C1.Win.C1Sizer.C1Sizer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepartCTL))
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.ucElemSel = New Syvoza.slCommun.ucBaseElemSel()
        Me.ucCTLStat1 = New Syvoza.Detail.dtStat.ucCTLStat()
        Me.ucDateVSel = New Syvoza.slCommun.ucDateRange()
        Me.ucDateASel = New Syvoza.slCommun.ucDateRange()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.lblNoResult = New System.Windows.Forms.Label()
        Me.btSearch = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btChangeDisplayMode = New System.Windows.Forms.Button()
        Me.UcDetStatArt1 = New Syvoza.Detail.dtStat.ucDetStatArt()
        Me.szMain = New C1.Win.C1Sizer.C1Sizer()
        Me.pnlResult = New System.Windows.Forms.Panel()
        Me.szResult = New C1.Win.C1Sizer.C1Sizer()
        Me.pnlFilter = New System.Windows.Forms.Panel()
        Me.szFilter = New C1.Win.C1Sizer.C1Sizer()
        CType(Me.szMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szMain.SuspendLayout()
        Me.pnlResult.SuspendLayout()
        CType(Me.szResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szResult.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        CType(Me.szFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = False
        Me.UcProdFilter1.AllowZeroBarCode = False
        Me.UcProdFilter1.idFourn = -1
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'ucElemSel
        '
        resources.ApplyResources(Me.ucElemSel, "ucElemSel")
        Me.ucElemSel.MonoSelectionId = 0
        Me.ucElemSel.Name = "ucElemSel"
        Me.ucElemSel.SingleSelection = False
        Me.ucElemSel.Title = "Magasin:"
        '
        'ucCTLStat1
        '
        resources.ApplyResources(Me.ucCTLStat1, "ucCTLStat1")
        Me.ucCTLStat1.Name = "ucCTLStat1"
        '
        'ucDateVSel
        '
        resources.ApplyResources(Me.ucDateVSel, "ucDateVSel")
        Me.ucDateVSel.Name = "ucDateVSel"
        Me.ucDateVSel.TitleBold = False
        Me.ucDateVSel.TitleText = "Période &vente:"
        '
        'ucDateASel
        '
        resources.ApplyResources(Me.ucDateASel, "ucDateASel")
        Me.ucDateASel.Name = "ucDateASel"
        Me.ucDateASel.TitleBold = False
        Me.ucDateASel.TitleText = "Période &achats:"
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'lblNoResult
        '
        Me.lblNoResult.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblNoResult.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        Me.lblNoResult.Name = "lblNoResult"
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        Me.btSearch.Name = "btSearch"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        '
        'btChangeDisplayMode
        '
        resources.ApplyResources(Me.btChangeDisplayMode, "btChangeDisplayMode")
        Me.btChangeDisplayMode.Name = "btChangeDisplayMode"
        '
        'UcDetStatArt1
        '
        resources.ApplyResources(Me.UcDetStatArt1, "UcDetStatArt1")
        Me.UcDetStatArt1.Name = "UcDetStatArt1"
        '
        'szMain
        '
        Me.szMain.AllowDrop = True
        Me.szMain.Controls.Add(Me.pnlResult)
        Me.szMain.Controls.Add(Me.pnlFilter)
        resources.ApplyResources(Me.szMain, "szMain")
        Me.szMain.GridDefinition = "24.9122807017544:False:True;74.9122807017544:False:False;	100:False:False;"
        Me.szMain.Name = "szMain"
        Me.szMain.SplitterWidth = 1
        Me.szMain.TabStop = False
        '
        'pnlResult
        '
        Me.pnlResult.Controls.Add(Me.szResult)
        resources.ApplyResources(Me.pnlResult, "pnlResult")
        Me.pnlResult.Name = "pnlResult"
        '
        'szResult
        '
        Me.szResult.AllowDrop = True
        Me.szResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.szResult.Controls.Add(Me.btPrint)
        Me.szResult.Controls.Add(Me.ucCTLStat1)
        Me.szResult.Controls.Add(Me.btClose)
        Me.szResult.Controls.Add(Me.btChangeDisplayMode)
        Me.szResult.Controls.Add(Me.UcDetStatArt1)
        resources.ApplyResources(Me.szResult, "szResult")
        Me.szResult.GridDefinition = resources.GetString("szResult.GridDefinition")
        Me.szResult.Name = "szResult"
        Me.szResult.SplitterWidth = 1
        Me.szResult.TabStop = False
        '
        'pnlFilter
        '
        Me.pnlFilter.Controls.Add(Me.szFilter)
        resources.ApplyResources(Me.pnlFilter, "pnlFilter")
        Me.pnlFilter.Name = "pnlFilter"
        '
        'szFilter
        '
        Me.szFilter.AllowDrop = True
        Me.szFilter.BackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.szFilter.Controls.Add(Me.lblNoResult)
        Me.szFilter.Controls.Add(Me.btSearch)
        Me.szFilter.Controls.Add(Me.UcProdFilter1)
        Me.szFilter.Controls.Add(Me.ucElemSel)
        Me.szFilter.Controls.Add(Me.ucDateVSel)
        Me.szFilter.Controls.Add(Me.ucDateASel)
        resources.ApplyResources(Me.szFilter, "szFilter")
        Me.szFilter.GridDefinition = resources.GetString("szFilter.GridDefinition")
        Me.szFilter.Name = "szFilter"
        Me.szFilter.SplitterWidth = 1
        Me.szFilter.TabStop = False
        '
        'frmRepartCTL
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.szMain)
        Me.Name = "frmRepartCTL"
        CType(Me.szMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szMain.ResumeLayout(False)
        Me.pnlResult.ResumeLayout(False)
        CType(Me.szResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szResult.ResumeLayout(False)
        Me.pnlFilter.ResumeLayout(False)
        CType(Me.szFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szFilter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
