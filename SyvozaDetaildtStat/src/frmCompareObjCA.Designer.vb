Partial Class frmCompareObjCA
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents dvStatCA As C1.Data.C1DataView
    Friend WithEvents DSStatObjCA As C1.Data.C1DataSet
    Protected Friend WithEvents ucSelectPeriode1 As Detail.dtStat.ucSelectPeriode
    Friend WithEvents dvStatObj As C1.Data.C1DataView

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareObjCA))
        Me.dvStatCA = New C1.Data.C1DataView
        Me.DSStatObjCA = New C1.Data.C1DataSet
        Me.dvStatObj = New C1.Data.C1DataView
        Me.ucSelectPeriode1 = New Detail.dtStat.ucSelectPeriode
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStatObjCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatObj, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.szDialog.Controls.Add(Me.ucSelectPeriode1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucSelectPeriode1, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'dvStatCA
        '
        Me.dvStatCA.BindingContextCtrl = Me
        Me.dvStatCA.DataSet = Me.DSStatObjCA
        Me.dvStatCA.Sort = "id"
        Me.dvStatCA.TableName = ""
        Me.dvStatCA.TableViewName = "StatCAMag"
        '
        'DSStatObjCA
        '
        Me.DSStatObjCA.BindingContextCtrl = Me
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
        Me.dvStatObj.BindingContextCtrl = Me
        Me.dvStatObj.DataSet = Me.DSStatObjCA
        Me.dvStatObj.Sort = "id"
        Me.dvStatObj.TableName = ""
        Me.dvStatObj.TableViewName = "StatObjMag"
        '
        'ucSelectPeriode1
        '
        Me.ucSelectPeriode1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucSelectPeriode1, "ucSelectPeriode1")
        Me.ucSelectPeriode1.Name = "ucSelectPeriode1"
        '
        'frmCompareObjCA
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCompareObjCA"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStatObjCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatObj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
