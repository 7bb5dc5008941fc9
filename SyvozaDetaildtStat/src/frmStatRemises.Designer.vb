<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmStatRemises
    Inherits Syvoza.slBaseGrid.frmBaseRech

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRemises))
        Me.UcProdFilter1 = New Syvoza.slStVt.ucBaseProdFilter()
        Me.UcDateRange1 = New Syvoza.slCommun.ucDateRange()
        Me.DSRechMod = New C1.Data.C1DataSet()
        Me.dvRechMod = New C1.Data.C1DataView()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRechMod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvRechMod, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.szDialog.Controls.Add(Me.UcProdFilter1)
        Me.szDialog.Controls.Add(Me.UcDateRange1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcDateRange1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcProdFilter1, 0)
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
        'UcProdFilter1
        '
        Me.UcProdFilter1.AllowBarCode = True
        Me.UcProdFilter1.AllowZeroBarCode = False
        Me.UcProdFilter1.idFourn = -1
        resources.ApplyResources(Me.UcProdFilter1, "UcProdFilter1")
        Me.UcProdFilter1.Name = "UcProdFilter1"
        '
        'UcDateRange1
        '
        resources.ApplyResources(Me.UcDateRange1, "UcDateRange1")
        Me.UcDateRange1.Name = "UcDateRange1"
        Me.UcDateRange1.TitleBold = False
        Me.UcDateRange1.TitleText = "&Période:"
        '
        'DSRechMod
        '
        Me.DSRechMod.DataLibrary = "slDataLibrary"
        Me.DSRechMod.DataLibraryUrl = ""
        Me.DSRechMod.DataSetDef = "DSRechMod"
        Me.DSRechMod.EnforceConstraints = False
        Me.DSRechMod.FillOnRequest = False
        Me.DSRechMod.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRechMod.Name = "DSRechMod"
        Me.DSRechMod.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRechMod.SchemaDef = Nothing
        '
        'dvRechMod
        '
        Me.dvRechMod.AllowAddNew = False
        Me.dvRechMod.AllowDelete = False
        Me.dvRechMod.DataSet = Me.DSRechMod
        Me.dvRechMod.TableName = ""
        Me.dvRechMod.TableViewName = "RechMod"
        '
        'frmStatRemises
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmStatRemises"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRechMod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvRechMod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UcProdFilter1 As Syvoza.slStVt.ucBaseProdFilter
    Friend WithEvents UcDateRange1 As Syvoza.slCommun.ucDateRange
    Friend WithEvents DSRechMod As C1.Data.C1DataSet
    Friend WithEvents dvRechMod As C1.Data.C1DataView
End Class
