<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartArticleConsult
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartArticleConsult))
        Me.ucDetStatArt1 = New Syvoza.Detail.dtStat.ucDetStatArt()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(18, 353)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(533, 322)
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(547, 294)
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(11, 132)
        Me.gbResult.Size = New System.Drawing.Size(745, 265)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(741, 248)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.ucDetStatArt1)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(767, 436)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.ucDetStatArt1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(684, 402)
        Me.btClose.Size = New System.Drawing.Size(72, 25)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(576, 402)
        Me.btPrint.Size = New System.Drawing.Size(102, 25)
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 436)
        Me.C1StatusBar1.Size = New System.Drawing.Size(767, 23)
        '
        'ucDetStatArt1
        '
        Me.ucDetStatArt1.Location = New System.Drawing.Point(11, 12)
        Me.ucDetStatArt1.Name = "ucDetStatArt1"
        Me.ucDetStatArt1.Size = New System.Drawing.Size(745, 115)
        Me.ucDetStatArt1.TabIndex = 9
        '
        'frmStartArticleConsult
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 459)
        Me.Name = "frmStartArticleConsult"
        Me.Text = "Consultation des statistiques article"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ucDetStatArt1 As Syvoza.Detail.dtStat.ucDetStatArt
End Class
