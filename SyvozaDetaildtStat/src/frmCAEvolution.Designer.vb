Imports System.ComponentModel
Imports Syvoza.slTools

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCAEvolution
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gbPeriode As System.Windows.Forms.GroupBox
    Public WithEvents udPeriode3 As Syvoza.slCommun.ucDateRange
    Public WithEvents udPeriode2 As Syvoza.slCommun.ucDateRange
    Public WithEvents udPeriode1 As Syvoza.slCommun.ucDateRange
    Friend WithEvents dtpAnnee As System.Windows.Forms.DateTimePicker
    Public WithEvents rbPeriodes As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents btGraph As System.Windows.Forms.Button
    Friend WithEvents DSStatCA As C1.Data.C1DataSet
    Friend WithEvents dvStatCA As C1.Data.C1DataView
    Friend WithEvents lblMag As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCAEvolution))
        Me.gbPeriode = New System.Windows.Forms.GroupBox()
        Me.udPeriode3 = New Syvoza.slCommun.ucDateRange()
        Me.udPeriode2 = New Syvoza.slCommun.ucDateRange()
        Me.udPeriode1 = New Syvoza.slCommun.ucDateRange()
        Me.dtpAnnee = New System.Windows.Forms.DateTimePicker()
        Me.rbPeriodes = New System.Windows.Forms.RadioButton()
        Me.rbAnnee = New System.Windows.Forms.RadioButton()
        Me.btGraph = New System.Windows.Forms.Button()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.DSStatCA = New C1.Data.C1DataSet()
        Me.dvStatCA = New C1.Data.C1DataView()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPeriode.SuspendLayout()
        CType(Me.DSStatCA, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.fgResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.btGraph)
        Me.szDialog.Controls.Add(Me.gbPeriode)
        Me.szDialog.Controls.Add(Me.lblMag)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.lblMag, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbPeriode, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btGraph, 0)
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
        Me.gbPeriode.Controls.Add(Me.udPeriode3)
        Me.gbPeriode.Controls.Add(Me.udPeriode2)
        Me.gbPeriode.Controls.Add(Me.udPeriode1)
        Me.gbPeriode.Controls.Add(Me.dtpAnnee)
        Me.gbPeriode.Controls.Add(Me.rbPeriodes)
        Me.gbPeriode.Controls.Add(Me.rbAnnee)
        Me.gbPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbPeriode, "gbPeriode")
        Me.gbPeriode.Name = "gbPeriode"
        Me.gbPeriode.TabStop = False
        '
        'udPeriode3
        '
        Me.udPeriode3.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.udPeriode3, "udPeriode3")
        Me.udPeriode3.Name = "udPeriode3"
        Me.udPeriode3.TitleBold = False
        Me.udPeriode3.TitleText = "Période &3:"
        '
        'udPeriode2
        '
        Me.udPeriode2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.udPeriode2, "udPeriode2")
        Me.udPeriode2.Name = "udPeriode2"
        Me.udPeriode2.TitleBold = False
        Me.udPeriode2.TitleText = "Période &2:"
        '
        'udPeriode1
        '
        Me.udPeriode1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.udPeriode1, "udPeriode1")
        Me.udPeriode1.Name = "udPeriode1"
        Me.udPeriode1.TitleBold = False
        Me.udPeriode1.TitleText = "Période &1:"
        '
        'dtpAnnee
        '
        resources.ApplyResources(Me.dtpAnnee, "dtpAnnee")
        Me.dtpAnnee.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAnnee.Name = "dtpAnnee"
        Me.dtpAnnee.ShowUpDown = True
        '
        'rbPeriodes
        '
        resources.ApplyResources(Me.rbPeriodes, "rbPeriodes")
        Me.rbPeriodes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPeriodes.Name = "rbPeriodes"
        '
        'rbAnnee
        '
        Me.rbAnnee.Checked = True
        resources.ApplyResources(Me.rbAnnee, "rbAnnee")
        Me.rbAnnee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbAnnee.Name = "rbAnnee"
        Me.rbAnnee.TabStop = True
        '
        'btGraph
        '
        resources.ApplyResources(Me.btGraph, "btGraph")
        Me.btGraph.Name = "btGraph"
        '
        'lblMag
        '
        Me.lblMag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMag.ForeColor = System.Drawing.Color.Blue
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'DSStatCA
        '
        Me.DSStatCA.BindingContextCtrl = Me
        Me.DSStatCA.DataLibrary = "slDataLibrary"
        Me.DSStatCA.DataLibraryUrl = ""
        Me.DSStatCA.DataSetDef = "DSStatCA"
        Me.DSStatCA.EnforceConstraints = False
        Me.DSStatCA.FillOnRequest = False
        Me.DSStatCA.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSStatCA.Name = "DSStatCA"
        Me.DSStatCA.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSStatCA.SchemaDef = Nothing
        '
        'dvStatCA
        '
        Me.dvStatCA.AllowAddNew = False
        Me.dvStatCA.AllowDelete = False
        Me.dvStatCA.BindingContextCtrl = Me
        Me.dvStatCA.DataSet = Me.DSStatCA
        Me.dvStatCA.ReadOnly = True
        Me.dvStatCA.TableName = ""
        Me.dvStatCA.TableViewName = ""
        '
        'frmCAEvolution
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCAEvolution"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPeriode.ResumeLayout(False)
        CType(Me.DSStatCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvStatCA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
