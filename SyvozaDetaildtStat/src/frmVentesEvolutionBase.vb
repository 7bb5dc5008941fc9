Imports Syvoza.slCommun.Utilities
Imports Syvoza.slCommun
Imports System.Drawing.Drawing2D
Imports Syvoza.slConnect

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmVentesEvolutionBase
    Inherits Syvoza.slBaseGrid.frmBaseRech

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			' components stays Nothing when no designer component needs disposing, hence the
			' check.
			If disposing AndAlso components IsNot Nothing Then
				' Components are released only when disposing is True; on a finalizer call only
				' the base disposal runs.
				components.Dispose()
			End If
		Finally
			' The Finally block runs the base disposal even when disposing the components throws,
			' so the form's own resources are still released.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVentesEvolutionBase))
        Me.gbPeriode = New System.Windows.Forms.GroupBox()
        Me.chkOnlyTwoPeriods = New System.Windows.Forms.CheckBox()
        Me.udPeriode3 = New Syvoza.slCommun.ucDateRange()
        Me.udPeriode2 = New Syvoza.slCommun.ucDateRange()
        Me.udPeriode1 = New Syvoza.slCommun.ucDateRange()
        Me.dtpAnnee = New System.Windows.Forms.DateTimePicker()
        Me.rbPeriodes = New System.Windows.Forms.RadioButton()
        Me.rbAnnee = New System.Windows.Forms.RadioButton()
        Me.lblLegende = New System.Windows.Forms.Label()
        Me.btGraph = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPeriode.SuspendLayout()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(14, 12)
        Me.elemSel.Size = New System.Drawing.Size(717, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(776, 99)
        Me.lblNoResult.Size = New System.Drawing.Size(120, 14)
        Me.lblNoResult.TabIndex = 3
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(779, 57)
        Me.btSearch.Size = New System.Drawing.Size(117, 39)
        Me.btSearch.TabIndex = 2
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(14, 126)
        Me.gbResult.Size = New System.Drawing.Size(906, 271)
        Me.gbResult.TabIndex = 4
        '
        'fgResult
        '
        Me.fgResult.ColumnInfo = "4,0,0,0,0,100,Columns:0{Caption:""aa"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgResult.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.fgResult.Location = New System.Drawing.Point(2, 16)
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 20
        Me.fgResult.Size = New System.Drawing.Size(902, 253)
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = CType(0, C1.Win.C1Sizer.AutoSizeEnum)
        Me.szDialog.Controls.Add(Me.btGraph)
        Me.szDialog.Controls.Add(Me.lblLegende)
        Me.szDialog.Controls.Add(Me.gbPeriode)
        Me.szDialog.Controls.Add(Me.lblTitle)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(932, 432)
        Me.szDialog.Controls.SetChildIndex(Me.lblTitle, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbPeriode, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblLegende, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btGraph, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(827, 402)
        Me.btClose.Size = New System.Drawing.Size(93, 24)
        Me.btClose.TabIndex = 6
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(708, 402)
        Me.btPrint.Size = New System.Drawing.Size(112, 24)
        Me.btPrint.TabIndex = 5
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 432)
        Me.C1StatusBar1.Size = New System.Drawing.Size(932, 23)
        '
        'gbPeriode
        '
        Me.gbPeriode.Controls.Add(Me.chkOnlyTwoPeriods)
        Me.gbPeriode.Controls.Add(Me.udPeriode3)
        Me.gbPeriode.Controls.Add(Me.udPeriode2)
        Me.gbPeriode.Controls.Add(Me.udPeriode1)
        Me.gbPeriode.Controls.Add(Me.dtpAnnee)
        Me.gbPeriode.Controls.Add(Me.rbPeriodes)
        Me.gbPeriode.Controls.Add(Me.rbAnnee)
        Me.gbPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbPeriode.Location = New System.Drawing.Point(14, 38)
        Me.gbPeriode.Name = "gbPeriode"
        Me.gbPeriode.Size = New System.Drawing.Size(717, 83)
        Me.gbPeriode.TabIndex = 1
        Me.gbPeriode.TabStop = False
        Me.gbPeriode.Text = "Période"
        '
        'chkOnlyTwoPeriods
        '
        Me.chkOnlyTwoPeriods.AutoSize = True
        Me.chkOnlyTwoPeriods.Location = New System.Drawing.Point(10, 15)
        Me.chkOnlyTwoPeriods.Name = "chkOnlyTwoPeriods"
        Me.chkOnlyTwoPeriods.Size = New System.Drawing.Size(147, 17)
        Me.chkOnlyTwoPeriods.TabIndex = 7
        Me.chkOnlyTwoPeriods.Text = "Calcul sur 2 périodes"
        Me.chkOnlyTwoPeriods.UseVisualStyleBackColor = True
        '
        'udPeriode3
        '
        Me.udPeriode3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.udPeriode3.Location = New System.Drawing.Point(560, 15)
        Me.udPeriode3.Name = "udPeriode3"
        Me.udPeriode3.Size = New System.Drawing.Size(145, 60)
        Me.udPeriode3.TabIndex = 5
        Me.udPeriode3.TitleBold = False
        Me.udPeriode3.TitleText = "Période &3:"
        '
        'udPeriode2
        '
        Me.udPeriode2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.udPeriode2.Location = New System.Drawing.Point(411, 15)
        Me.udPeriode2.Name = "udPeriode2"
        Me.udPeriode2.Size = New System.Drawing.Size(145, 60)
        Me.udPeriode2.TabIndex = 4
        Me.udPeriode2.TitleBold = False
        Me.udPeriode2.TitleText = "Période &2:"
        '
        'udPeriode1
        '
        Me.udPeriode1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.udPeriode1.Location = New System.Drawing.Point(261, 15)
        Me.udPeriode1.Name = "udPeriode1"
        Me.udPeriode1.Size = New System.Drawing.Size(145, 60)
        Me.udPeriode1.TabIndex = 3
        Me.udPeriode1.TitleBold = False
        Me.udPeriode1.TitleText = "Période &1:"
        '
        'dtpAnnee
        '
        Me.dtpAnnee.CustomFormat = "yyyy"
        Me.dtpAnnee.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAnnee.Location = New System.Drawing.Point(93, 38)
        Me.dtpAnnee.Name = "dtpAnnee"
        Me.dtpAnnee.ShowUpDown = True
        Me.dtpAnnee.Size = New System.Drawing.Size(66, 21)
        Me.dtpAnnee.TabIndex = 1
        '
        'rbPeriodes
        '
        Me.rbPeriodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPeriodes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbPeriodes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbPeriodes.Location = New System.Drawing.Point(175, 38)
        Me.rbPeriodes.Name = "rbPeriodes"
        Me.rbPeriodes.Size = New System.Drawing.Size(80, 20)
        Me.rbPeriodes.TabIndex = 2
        Me.rbPeriodes.Text = "&Périodes:"
        '
        'rbAnnee
        '
        Me.rbAnnee.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbAnnee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbAnnee.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbAnnee.Location = New System.Drawing.Point(6, 33)
        Me.rbAnnee.Name = "rbAnnee"
        Me.rbAnnee.Size = New System.Drawing.Size(85, 37)
        Me.rbAnnee.TabIndex = 0
        Me.rbAnnee.Text = "&Années complètes"
        '
        'lblLegende
        '
        Me.lblLegende.Location = New System.Drawing.Point(217, 407)
        Me.lblLegende.Name = "lblLegende"
        Me.lblLegende.Size = New System.Drawing.Size(295, 17)
        Me.lblLegende.TabIndex = 8
        Me.lblLegende.Text = "légende"
        '
        'btGraph
        '
        Me.btGraph.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btGraph.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btGraph.Location = New System.Drawing.Point(611, 402)
        Me.btGraph.Name = "btGraph"
        Me.btGraph.Size = New System.Drawing.Size(91, 24)
        Me.btGraph.TabIndex = 9
        Me.btGraph.Text = "Graphe (F6)"
        '
        'lblTitle
        '
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(719, 112)
        Me.lblTitle.TabIndex = 10
        Me.lblTitle.Text = "lblTitle"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmVentesEvolutionBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(932, 455)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(931, 484)
        Me.Name = "frmVentesEvolutionBase"
        Me.Text = "Evolution détaillée des ventes"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPeriode.ResumeLayout(False)
        Me.gbPeriode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' gbPeriode contains the year picker, both radio buttons, the three period ranges and the
    ''' two-period checkbox, so these controls move and lay out together.
    ''' </summary>
    Friend WithEvents gbPeriode As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The three period ranges are Protected rather than Friend, so forms deriving from this one in
    ''' other assemblies can still read and set them.
    ''' </summary>
    Protected WithEvents udPeriode3 As Syvoza.slCommun.ucDateRange
    Protected WithEvents udPeriode2 As Syvoza.slCommun.ucDateRange
    Protected WithEvents udPeriode1 As Syvoza.slCommun.ucDateRange
    ''' <summary>
    ''' The custom "yyyy" format with up-down arrows makes the picker display and step only the
    ''' year.
    ''' </summary>
    Friend WithEvents dtpAnnee As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' rbPeriodes and rbAnnee share gbPeriode as parent, so Windows Forms keeps them mutually
    ''' exclusive.
    ''' </summary>
    Friend WithEvents rbPeriodes As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents chkOnlyTwoPeriods As System.Windows.Forms.CheckBox
    Friend WithEvents lblLegende As System.Windows.Forms.Label
    Friend WithEvents btGraph As System.Windows.Forms.Button
    ''' <summary>
    ''' lblTitle spans the selector and period area. Because each SetChildIndex call brings its
    ''' control to the front and lblTitle is moved first, it ends up behind the controls it
    ''' overlaps.
    ''' </summary>
    Friend WithEvents lblTitle As System.Windows.Forms.Label

#Region " Variables / paramètres PROPRIETES "

    ''' <summary>
    ''' refYear and idElem default to 0 until a caller assigns them.
    ''' </summary>
    Protected refYear As Integer
    Protected idElem As Integer

    ''' <summary>
    ''' colGroupValues is declared without New, so it stays Nothing until created.
    ''' </summary>
    Private colGroupValues As Dictionary(Of colMenu, Boolean)
#End Region

End Class
