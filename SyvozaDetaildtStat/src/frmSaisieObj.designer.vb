Imports Syvoza.slBaseGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaisieObj
    Inherits frmBaseRech

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaisieObj))
        Me.gbPeriode = New System.Windows.Forms.GroupBox()
        Me.dtpMois = New C1.Win.C1Input.C1DateEdit()
        Me.dtpAnnee = New System.Windows.Forms.DateTimePicker()
        Me.rbMois = New System.Windows.Forms.RadioButton()
        Me.rbAnnee = New System.Windows.Forms.RadioButton()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.btCalcul = New System.Windows.Forms.Button()
        Me.DSStatObjCA = New C1.Data.C1DataSet()
        Me.dvStatObj = New C1.Data.C1DataView()
        Me.dvStatCA = New C1.Data.C1DataView()
        Me.btOK = New System.Windows.Forms.Button()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPeriode.SuspendLayout()
        CType(Me.dtpMois, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSStatObjCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatObj, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.szDialog.Controls.Add(Me.gbPeriode)
        Me.szDialog.Controls.Add(Me.btOK)
        Me.szDialog.Controls.Add(Me.lblMag)
        Me.szDialog.Controls.Add(Me.btCalcul)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btCalcul, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblMag, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btOK, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbPeriode, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'gbPeriode
        '
        Me.gbPeriode.Controls.Add(Me.dtpMois)
        Me.gbPeriode.Controls.Add(Me.dtpAnnee)
        Me.gbPeriode.Controls.Add(Me.rbMois)
        Me.gbPeriode.Controls.Add(Me.rbAnnee)
        Me.gbPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbPeriode, "gbPeriode")
        Me.gbPeriode.Name = "gbPeriode"
        Me.gbPeriode.TabStop = False
        '
        'dtpMois
        '
        resources.ApplyResources(Me.dtpMois, "dtpMois")
        Me.dtpMois.Name = "dtpMois"
        '
        'dtpAnnee
        '
        resources.ApplyResources(Me.dtpAnnee, "dtpAnnee")
        Me.dtpAnnee.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAnnee.Name = "dtpAnnee"
        Me.dtpAnnee.ShowUpDown = True
        '
        'rbMois
        '
        resources.ApplyResources(Me.rbMois, "rbMois")
        Me.rbMois.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbMois.Name = "rbMois"
        '
        'rbAnnee
        '
        Me.rbAnnee.Checked = True
        resources.ApplyResources(Me.rbAnnee, "rbAnnee")
        Me.rbAnnee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbAnnee.Name = "rbAnnee"
        Me.rbAnnee.TabStop = True
        '
        'lblMag
        '
        Me.lblMag.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'btCalcul
        '
        resources.ApplyResources(Me.btCalcul, "btCalcul")
        Me.btCalcul.Name = "btCalcul"
        Me.btCalcul.UseVisualStyleBackColor = True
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
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'frmSaisieObj
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmSaisieObj"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPeriode.ResumeLayout(False)
        CType(Me.dtpMois, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSStatObjCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatObj, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents gbPeriode As System.Windows.Forms.GroupBox
    Friend WithEvents dtpAnnee As System.Windows.Forms.DateTimePicker
    Friend WithEvents rbMois As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents btCalcul As System.Windows.Forms.Button
    Friend WithEvents DSStatObjCA As C1.Data.C1DataSet
    Friend WithEvents dvStatObj As C1.Data.C1DataView
    Friend WithEvents dvStatCA As C1.Data.C1DataView
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents dtpMois As C1.Win.C1Input.C1DateEdit
End Class
