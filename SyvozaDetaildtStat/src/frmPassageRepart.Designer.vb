<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassageRepart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassageRepart))
        Me.UcDateRange1 = New Syvoza.slCommun.ucDateRange
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(12, 10)
        Me.elemSel.Size = New System.Drawing.Size(368, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(290, 81)
        Me.lblNoResult.Size = New System.Drawing.Size(90, 14)
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(290, 36)
        Me.btSearch.Size = New System.Drawing.Size(90, 42)
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(12, 101)
        Me.gbResult.Size = New System.Drawing.Size(368, 278)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(364, 261)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = CType(0, C1.Win.C1FlexGrid.TreeStyleFlags)
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.UcDateRange1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(396, 421)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.UcDateRange1, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(316, 383)
        Me.btClose.Size = New System.Drawing.Size(64, 24)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(227, 383)
        Me.btPrint.Size = New System.Drawing.Size(83, 24)
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 421)
        Me.C1StatusBar1.Size = New System.Drawing.Size(396, 23)
        '
        'UcDateRange1
        '
        Me.UcDateRange1.Location = New System.Drawing.Point(8, 36)
        Me.UcDateRange1.Name = "UcDateRange1"
        Me.UcDateRange1.Size = New System.Drawing.Size(124, 59)
        Me.UcDateRange1.TabIndex = 6
        Me.UcDateRange1.TitleBold = False
        Me.UcDateRange1.TitleText = "&Période:"
        '
        'frmPassageRepart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(396, 444)
        Me.MinimumSize = New System.Drawing.Size(404, 473)
        Me.Name = "frmPassageRepart"
        Me.Text = "Répartition horaire des passages"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UcDateRange1 As slCommun.ucDateRange
End Class
