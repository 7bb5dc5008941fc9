<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareObjCADetail
    Inherits Syvoza.slBaseGrid.frmBaseGrid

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

    Friend WithEvents gbInfos As System.Windows.Forms.GroupBox
    Friend WithEvents chkCumul As System.Windows.Forms.CheckBox
    Friend WithEvents lblShowPeriode As System.Windows.Forms.Label
    Friend WithEvents lblPeriode As System.Windows.Forms.Label
    Friend WithEvents lblNomMag As System.Windows.Forms.Label
    Friend WithEvents DSStatObjCA As C1.Data.C1DataSet
    Friend WithEvents dvStatObj As C1.Data.C1DataView
    Friend WithEvents dvStatCA As C1.Data.C1DataView
    Friend WithEvents lblMag As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareObjCADetail))
        Me.gbInfos = New System.Windows.Forms.GroupBox()
        Me.chkCumul = New System.Windows.Forms.CheckBox()
        Me.lblShowPeriode = New System.Windows.Forms.Label()
        Me.lblPeriode = New System.Windows.Forms.Label()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.lblNomMag = New System.Windows.Forms.Label()
        Me.DSStatObjCA = New C1.Data.C1DataSet()
        Me.dvStatObj = New C1.Data.C1DataView()
        Me.dvStatCA = New C1.Data.C1DataView()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbInfos.SuspendLayout()
        CType(Me.DSStatObjCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatObj, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        CType(Me.fgResult.Rows, C1.Win.C1FlexGrid.RowColCollection).DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.gbInfos)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbInfos, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'gbInfos
        '
        Me.gbInfos.Controls.Add(Me.chkCumul)
        Me.gbInfos.Controls.Add(Me.lblShowPeriode)
        Me.gbInfos.Controls.Add(Me.lblPeriode)
        Me.gbInfos.Controls.Add(Me.lblMag)
        Me.gbInfos.Controls.Add(Me.lblNomMag)
        Me.gbInfos.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbInfos, "gbInfos")
        Me.gbInfos.Name = "gbInfos"
        Me.gbInfos.TabStop = False
        '
        'chkCumul
        '
        Me.chkCumul.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.chkCumul, "chkCumul")
        Me.chkCumul.Name = "chkCumul"
        '
        'lblShowPeriode
        '
        Me.lblShowPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblShowPeriode, "lblShowPeriode")
        Me.lblShowPeriode.Name = "lblShowPeriode"
        '
        'lblPeriode
        '
        Me.lblPeriode.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblPeriode, "lblPeriode")
        Me.lblPeriode.Name = "lblPeriode"
        '
        'lblMag
        '
        Me.lblMag.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'lblNomMag
        '
        Me.lblNomMag.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblNomMag, "lblNomMag")
        Me.lblNomMag.Name = "lblNomMag"
        '
        'DSStatObjCA
        '
        Me.DSStatObjCA.DataLibrary = "slDataLibrary"
        Me.DSStatObjCA.DataLibraryUrl = ""
        Me.DSStatObjCA.DataSetDef = "DSStatObjCA"
        Me.DSStatObjCA.FillOnRequest = False
        Me.DSStatObjCA.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStatObjCA.Name = "DSStatObjCA"
        Me.DSStatObjCA.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStatObjCA.SchemaDef = Nothing
        '
        'dvStatObj
        '
        Me.dvStatObj.DataSet = Me.DSStatObjCA
        Me.dvStatObj.TableName = ""
        Me.dvStatObj.TableViewName = ""
        '
        'dvStatCA
        '
        Me.dvStatCA.DataSet = Me.DSStatObjCA
        Me.dvStatCA.TableName = ""
        Me.dvStatCA.TableViewName = ""
        '
        'frmCompareObjCADetail
        '
        Me.AutoSearch = True
        Me.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCompareObjCADetail"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbInfos.ResumeLayout(False)
        CType(Me.DSStatObjCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatObj, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
