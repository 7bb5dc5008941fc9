<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCASyntVente
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCASyntVente))
        Me.ucSelectPeriode1 = New slCommun.ucSelectPeriode()
        Me.chkDisplayAchats = New System.Windows.Forms.CheckBox()
        Me.chkDisplayVentesReel = New System.Windows.Forms.CheckBox()
        Me.chkDisplayInfoComptables = New System.Windows.Forms.CheckBox()
        Me.chkDisplayReduc = New System.Windows.Forms.CheckBox()
        Me.chkDisplayVentes = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDisplayPassages = New System.Windows.Forms.CheckBox()
        Me.dvSyntCA = New C1.Data.C1DataView()
        Me.DSSyntheseCA = New C1.Data.C1DataSet()
        Me.cbGroupBy = New System.Windows.Forms.ComboBox()
        Me.lblTGroup = New System.Windows.Forms.Label()
        Me.dvSyntCAJour = New C1.Data.C1DataView()
        Me.dvSyntCAMois = New C1.Data.C1DataView()
        Me.dvSyntCAAnnee = New C1.Data.C1DataView()
        Me.chkDisplayDetailsCC = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dvSyntCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSSyntheseCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvSyntCAJour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvSyntCAMois, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvSyntCAAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.szDialog.Controls.Add(Me.chkDisplayDetailsCC)
        Me.szDialog.Controls.Add(Me.lblTGroup)
        Me.szDialog.Controls.Add(Me.cbGroupBy)
        Me.szDialog.Controls.Add(Me.GroupBox1)
        Me.szDialog.Controls.Add(Me.ucSelectPeriode1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucSelectPeriode1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbGroupBy, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblTGroup, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkDisplayDetailsCC, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'ucSelectPeriode1
        '
        Me.ucSelectPeriode1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucSelectPeriode1, "ucSelectPeriode1")
        Me.ucSelectPeriode1.Name = "ucSelectPeriode1"
        '
        'chkDisplayAchats
        '
        Me.chkDisplayAchats.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayAchats, "chkDisplayAchats")
        Me.chkDisplayAchats.Name = "chkDisplayAchats"
        Me.tTip.SetToolTip(Me.chkDisplayAchats, resources.GetString("chkDisplayAchats.ToolTip"))
        '
        'chkDisplayVentesReel
        '
        Me.chkDisplayVentesReel.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayVentesReel, "chkDisplayVentesReel")
        Me.chkDisplayVentesReel.Name = "chkDisplayVentesReel"
        Me.tTip.SetToolTip(Me.chkDisplayVentesReel, resources.GetString("chkDisplayVentesReel.ToolTip"))
        '
        'chkDisplayInfoComptables
        '
        Me.chkDisplayInfoComptables.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayInfoComptables, "chkDisplayInfoComptables")
        Me.chkDisplayInfoComptables.Name = "chkDisplayInfoComptables"
        Me.tTip.SetToolTip(Me.chkDisplayInfoComptables, resources.GetString("chkDisplayInfoComptables.ToolTip"))
        '
        'chkDisplayReduc
        '
        Me.chkDisplayReduc.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayReduc, "chkDisplayReduc")
        Me.chkDisplayReduc.Name = "chkDisplayReduc"
        '
        'chkDisplayVentes
        '
        Me.chkDisplayVentes.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayVentes, "chkDisplayVentes")
        Me.chkDisplayVentes.Name = "chkDisplayVentes"
        Me.tTip.SetToolTip(Me.chkDisplayVentes, resources.GetString("chkDisplayVentes.ToolTip"))
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDisplayPassages)
        Me.GroupBox1.Controls.Add(Me.chkDisplayVentes)
        Me.GroupBox1.Controls.Add(Me.chkDisplayReduc)
        Me.GroupBox1.Controls.Add(Me.chkDisplayAchats)
        Me.GroupBox1.Controls.Add(Me.chkDisplayInfoComptables)
        Me.GroupBox1.Controls.Add(Me.chkDisplayVentesReel)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkDisplayPassages
        '
        Me.chkDisplayPassages.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkDisplayPassages, "chkDisplayPassages")
        Me.chkDisplayPassages.Name = "chkDisplayPassages"
        Me.tTip.SetToolTip(Me.chkDisplayPassages, resources.GetString("chkDisplayPassages.ToolTip"))
        '
        'dvSyntCA
        '
        Me.dvSyntCA.BindingContextCtrl = Me
        Me.dvSyntCA.DataSet = Me.DSSyntheseCA
        Me.dvSyntCA.TableName = ""
        Me.dvSyntCA.TableViewName = "StatSyntheseVenteCA"
        '
        'DSSyntheseCA
        '
        Me.DSSyntheseCA.BindingContextCtrl = Me
        Me.DSSyntheseCA.DataLibrary = "slDataLibrary"
        Me.DSSyntheseCA.DataLibraryUrl = ""
        Me.DSSyntheseCA.DataSetDef = "DSStatSyntheseVenteCA"
        Me.DSSyntheseCA.FillOnRequest = False
        Me.DSSyntheseCA.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSSyntheseCA.Name = "DSSyntheseCA"
        Me.DSSyntheseCA.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSSyntheseCA.SchemaDef = Nothing
        '
        'cbGroupBy
        '
        Me.cbGroupBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbGroupBy, "cbGroupBy")
        Me.cbGroupBy.Name = "cbGroupBy"
        '
        'lblTGroup
        '
        resources.ApplyResources(Me.lblTGroup, "lblTGroup")
        Me.lblTGroup.Name = "lblTGroup"
        '
        'dvSyntCAJour
        '
        Me.dvSyntCAJour.BindingContextCtrl = Me
        Me.dvSyntCAJour.DataSet = Me.DSSyntheseCA
        Me.dvSyntCAJour.TableName = ""
        Me.dvSyntCAJour.TableViewName = "StatSyntheseVenteCAJour"
        '
        'dvSyntCAMois
        '
        Me.dvSyntCAMois.BindingContextCtrl = Me
        Me.dvSyntCAMois.DataSet = Me.DSSyntheseCA
        Me.dvSyntCAMois.TableName = ""
        Me.dvSyntCAMois.TableViewName = "StatSyntheseVenteCAMois"
        '
        'dvSyntCAAnnee
        '
        Me.dvSyntCAAnnee.BindingContextCtrl = Me
        Me.dvSyntCAAnnee.DataSet = Me.DSSyntheseCA
        Me.dvSyntCAAnnee.TableName = ""
        Me.dvSyntCAAnnee.TableViewName = "StatSyntheseVenteCAAnnee"
        '
        'chkDisplayDetailsCC
        '
        resources.ApplyResources(Me.chkDisplayDetailsCC, "chkDisplayDetailsCC")
        Me.chkDisplayDetailsCC.Name = "chkDisplayDetailsCC"
        Me.tTip.SetToolTip(Me.chkDisplayDetailsCC, resources.GetString("chkDisplayDetailsCC.ToolTip"))
        Me.chkDisplayDetailsCC.UseVisualStyleBackColor = True
        '
        'frmCASyntVente
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Name = "frmCASyntVente"
        Me.VisualStyleHolder = CType(4, C1.Win.C1Ribbon.VisualStyle)
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dvSyntCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSSyntheseCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvSyntCAJour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvSyntCAMois, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvSyntCAAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents ucSelectPeriode1 As slCommun.ucSelectPeriode
    Protected Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DSSyntheseCA As C1.Data.C1DataSet
    Friend WithEvents dvSyntCA As C1.Data.C1DataView
    Public WithEvents chkDisplayAchats As System.Windows.Forms.CheckBox
    Public WithEvents chkDisplayVentesReel As System.Windows.Forms.CheckBox
    Public WithEvents chkDisplayInfoComptables As System.Windows.Forms.CheckBox
    Public WithEvents chkDisplayReduc As System.Windows.Forms.CheckBox
    Public WithEvents chkDisplayVentes As System.Windows.Forms.CheckBox
    Friend WithEvents cbGroupBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblTGroup As System.Windows.Forms.Label
    Friend WithEvents dvSyntCAJour As C1.Data.C1DataView
    Friend WithEvents dvSyntCAAnnee As C1.Data.C1DataView
    Public WithEvents chkDisplayPassages As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayDetailsCC As System.Windows.Forms.CheckBox
    Friend WithEvents dvSyntCAMois As C1.Data.C1DataView
End Class
