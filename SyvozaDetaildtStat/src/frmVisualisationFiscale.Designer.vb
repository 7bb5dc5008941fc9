<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVisualisationFiscale
    Inherits Syvoza.slBaseGrid.frmBaseRech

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVisualisationFiscale))
        Me.gbPeriode = New System.Windows.Forms.GroupBox()
        Me.rbAnnee = New System.Windows.Forms.RadioButton()
        Me.rbMois = New System.Windows.Forms.RadioButton()
        Me.rbJour = New System.Windows.Forms.RadioButton()
        Me.fgExercice = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ucPeriode = New Syvoza.slCommun.ucDateRange()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPeriode.SuspendLayout()
        CType(Me.fgExercice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(9, 11)
        Me.elemSel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.elemSel.Size = New System.Drawing.Size(432, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(425, 72)
        Me.lblNoResult.Size = New System.Drawing.Size(88, 14)
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(428, 35)
        Me.btSearch.Size = New System.Drawing.Size(85, 34)
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(9, 239)
        Me.gbResult.Size = New System.Drawing.Size(567, 223)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(563, 206)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.ucPeriode)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.Controls.Add(Me.fgExercice)
        Me.szDialog.Controls.Add(Me.gbPeriode)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(588, 496)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbPeriode, 0)
        Me.szDialog.Controls.SetChildIndex(Me.fgExercice, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucPeriode, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(512, 467)
        Me.btClose.Size = New System.Drawing.Size(64, 23)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(414, 467)
        Me.btPrint.Size = New System.Drawing.Size(85, 23)
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 496)
        Me.C1StatusBar1.Size = New System.Drawing.Size(588, 23)
        '
        'gbPeriode
        '
        Me.gbPeriode.Controls.Add(Me.rbAnnee)
        Me.gbPeriode.Controls.Add(Me.rbMois)
        Me.gbPeriode.Controls.Add(Me.rbJour)
        Me.gbPeriode.Location = New System.Drawing.Point(9, 40)
        Me.gbPeriode.Name = "gbPeriode"
        Me.gbPeriode.Size = New System.Drawing.Size(185, 58)
        Me.gbPeriode.TabIndex = 7
        Me.gbPeriode.TabStop = False
        Me.gbPeriode.Text = "Type de clôture"
        '
        'rbAnnee
        '
        Me.rbAnnee.AutoSize = True
        Me.rbAnnee.Location = New System.Drawing.Point(110, 19)
        Me.rbAnnee.Name = "rbAnnee"
        Me.rbAnnee.Size = New System.Drawing.Size(56, 17)
        Me.rbAnnee.TabIndex = 2
        Me.rbAnnee.Text = "Année"
        Me.rbAnnee.UseVisualStyleBackColor = True
        '
        'rbMois
        '
        Me.rbMois.AutoSize = True
        Me.rbMois.Checked = True
        Me.rbMois.Location = New System.Drawing.Point(57, 19)
        Me.rbMois.Name = "rbMois"
        Me.rbMois.Size = New System.Drawing.Size(47, 17)
        Me.rbMois.TabIndex = 1
        Me.rbMois.TabStop = True
        Me.rbMois.Text = "Mois"
        Me.rbMois.UseVisualStyleBackColor = True
        '
        'rbJour
        '
        Me.rbJour.AutoSize = True
        Me.rbJour.Location = New System.Drawing.Point(6, 19)
        Me.rbJour.Name = "rbJour"
        Me.rbJour.Size = New System.Drawing.Size(45, 17)
        Me.rbJour.TabIndex = 0
        Me.rbJour.Text = "Jour"
        Me.rbJour.UseVisualStyleBackColor = True
        '
        'fgExercice
        '
        Me.fgExercice.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgExercice.AllowEditing = False
        Me.fgExercice.ColumnInfo = resources.GetString("fgExercice.ColumnInfo")
        Me.fgExercice.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgExercice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.fgExercice.ForeColor = System.Drawing.Color.Black
        Me.fgExercice.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.fgExercice.Location = New System.Drawing.Point(9, 122)
        Me.fgExercice.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.fgExercice.Name = "fgExercice"
        Me.fgExercice.Rows.Count = 3
        Me.fgExercice.Rows.DefaultSize = 19
        Me.fgExercice.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgExercice.Size = New System.Drawing.Size(567, 113)
        Me.fgExercice.StyleInfo = resources.GetString("fgExercice.StyleInfo")
        Me.fgExercice.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.fgExercice.TabIndex = 12
        Me.fgExercice.Tree.Column = 0
        Me.fgExercice.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 105)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Exercice courant"
        '
        'ucPeriode
        '
        Me.ucPeriode.IsReadOnly = False
        Me.ucPeriode.Location = New System.Drawing.Point(200, 38)
        Me.ucPeriode.Name = "ucPeriode"
        Me.ucPeriode.Size = New System.Drawing.Size(124, 60)
        Me.ucPeriode.TabIndex = 14
        Me.ucPeriode.TitleBold = False
        Me.ucPeriode.TitleText = "&Période:"
        '
        'frmVisualisationFiscale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 519)
        Me.MinimumSize = New System.Drawing.Size(596, 548)
        Me.Name = "frmVisualisationFiscale"
        Me.Text = "Visualisation des informations de clôture fiscale"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPeriode.ResumeLayout(False)
        Me.gbPeriode.PerformLayout()
        CType(Me.fgExercice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbPeriode As System.Windows.Forms.GroupBox
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents rbMois As System.Windows.Forms.RadioButton
    Friend WithEvents rbJour As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents fgExercice As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ucPeriode As slCommun.ucDateRange
End Class
