Imports Syvoza.slCommun
Imports C1.Win.C1FlexGrid
Imports Syvoza.slTools
Partial Class frmClotureFiscale
    Inherits slBaseGrid.frmBaseRech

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClotureFiscale))
        Me.gbPeriode = New System.Windows.Forms.GroupBox()
        Me.rbAnnee = New System.Windows.Forms.RadioButton()
        Me.rbMois = New System.Windows.Forms.RadioButton()
        Me.rbJour = New System.Windows.Forms.RadioButton()
        Me.lblExerciceInfo = New System.Windows.Forms.Label()
        Me.gbExerciceFiscal = New System.Windows.Forms.GroupBox()
        Me.rbPrecedent = New System.Windows.Forms.RadioButton()
        Me.rbActuel = New System.Windows.Forms.RadioButton()
        Me.btCloture = New System.Windows.Forms.Button()
        Me.chkHideClosed = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbGroupement = New System.Windows.Forms.ComboBox()
        Me.lblWarning2018 = New System.Windows.Forms.Label()
        Me.pbCheckInfo = New System.Windows.Forms.PictureBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ErrorProvider2 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPeriode.SuspendLayout()
        Me.gbExerciceFiscal.SuspendLayout()
        CType(Me.pbCheckInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        Me.elemSel.Location = New System.Drawing.Point(12, 12)
        Me.elemSel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.elemSel.Size = New System.Drawing.Size(376, 20)
        '
        'lblNoResult
        '
        Me.lblNoResult.Location = New System.Drawing.Point(524, 77)
        Me.lblNoResult.Size = New System.Drawing.Size(75, 14)
        '
        'btSearch
        '
        Me.btSearch.Location = New System.Drawing.Point(524, 42)
        Me.btSearch.Size = New System.Drawing.Size(75, 32)
        '
        'gbResult
        '
        Me.gbResult.Controls.Add(Me.pbCheckInfo)
        Me.gbResult.Location = New System.Drawing.Point(14, 101)
        Me.gbResult.Size = New System.Drawing.Size(597, 296)
        Me.gbResult.Controls.SetChildIndex(Me.fgResult, 0)
        Me.gbResult.Controls.SetChildIndex(Me.pbCheckInfo, 0)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Size = New System.Drawing.Size(593, 279)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.lblWarning2018)
        Me.szDialog.Controls.Add(Me.cbGroupement)
        Me.szDialog.Controls.Add(Me.Label1)
        Me.szDialog.Controls.Add(Me.chkHideClosed)
        Me.szDialog.Controls.Add(Me.btCloture)
        Me.szDialog.Controls.Add(Me.gbExerciceFiscal)
        Me.szDialog.Controls.Add(Me.gbPeriode)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        Me.szDialog.Size = New System.Drawing.Size(617, 430)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbPeriode, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbExerciceFiscal, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btCloture, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkHideClosed, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label1, 0)
        Me.szDialog.Controls.SetChildIndex(Me.cbGroupement, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblWarning2018, 0)
        '
        'btClose
        '
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        '
        'btPrint
        '
        Me.btPrint.Location = New System.Drawing.Point(536, 391)
        Me.btPrint.Size = New System.Drawing.Size(73, 16)
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 430)
        Me.C1StatusBar1.Size = New System.Drawing.Size(617, 23)
        '
        'gbPeriode
        '
        Me.gbPeriode.Controls.Add(Me.rbAnnee)
        Me.gbPeriode.Controls.Add(Me.rbMois)
        Me.gbPeriode.Controls.Add(Me.rbJour)
        Me.gbPeriode.Location = New System.Drawing.Point(14, 38)
        Me.gbPeriode.Name = "gbPeriode"
        Me.gbPeriode.Size = New System.Drawing.Size(184, 58)
        Me.gbPeriode.TabIndex = 6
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
        'lblExerciceInfo
        '
        Me.lblExerciceInfo.AutoSize = True
        Me.lblExerciceInfo.Location = New System.Drawing.Point(6, 39)
        Me.lblExerciceInfo.Name = "lblExerciceInfo"
        Me.lblExerciceInfo.Size = New System.Drawing.Size(70, 13)
        Me.lblExerciceInfo.TabIndex = 7
        Me.lblExerciceInfo.Text = "Du {0} au {1}"
        '
        'gbExerciceFiscal
        '
        Me.gbExerciceFiscal.Controls.Add(Me.rbPrecedent)
        Me.gbExerciceFiscal.Controls.Add(Me.rbActuel)
        Me.gbExerciceFiscal.Controls.Add(Me.lblExerciceInfo)
        Me.gbExerciceFiscal.Location = New System.Drawing.Point(204, 38)
        Me.gbExerciceFiscal.Name = "gbExerciceFiscal"
        Me.gbExerciceFiscal.Size = New System.Drawing.Size(184, 56)
        Me.gbExerciceFiscal.TabIndex = 8
        Me.gbExerciceFiscal.TabStop = False
        Me.gbExerciceFiscal.Text = "Exercice fiscal"
        '
        'rbPrecedent
        '
        Me.rbPrecedent.AutoSize = True
        Me.rbPrecedent.Location = New System.Drawing.Point(77, 19)
        Me.rbPrecedent.Name = "rbPrecedent"
        Me.rbPrecedent.Size = New System.Drawing.Size(74, 17)
        Me.rbPrecedent.TabIndex = 9
        Me.rbPrecedent.Text = "Précédent"
        Me.rbPrecedent.UseVisualStyleBackColor = True
        '
        'rbActuel
        '
        Me.rbActuel.AutoSize = True
        Me.rbActuel.Checked = True
        Me.rbActuel.Location = New System.Drawing.Point(9, 19)
        Me.rbActuel.Name = "rbActuel"
        Me.rbActuel.Size = New System.Drawing.Size(62, 17)
        Me.rbActuel.TabIndex = 8
        Me.rbActuel.TabStop = True
        Me.rbActuel.Text = "Courant"
        Me.rbActuel.UseVisualStyleBackColor = True
        '
        'btCloture
        '
        Me.btCloture.Location = New System.Drawing.Point(443, 404)
        Me.btCloture.Name = "btCloture"
        Me.btCloture.Size = New System.Drawing.Size(75, 23)
        Me.btCloture.TabIndex = 10
        Me.btCloture.Text = "Clôturer"
        Me.btCloture.UseVisualStyleBackColor = True
        '
        'chkHideClosed
        '
        Me.chkHideClosed.AutoSize = True
        Me.chkHideClosed.Location = New System.Drawing.Point(394, 15)
        Me.chkHideClosed.Name = "chkHideClosed"
        Me.chkHideClosed.Size = New System.Drawing.Size(197, 17)
        Me.chkHideClosed.TabIndex = 11
        Me.chkHideClosed.Text = "Afficher uniquement les non clôturés"
        Me.chkHideClosed.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 408)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Groupement"
        '
        'cbGroupement
        '
        Me.cbGroupement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGroupement.FormattingEnabled = True
        Me.cbGroupement.Items.AddRange(New Object() {"Magasin", "Date"})
        Me.cbGroupement.Location = New System.Drawing.Point(83, 406)
        Me.cbGroupement.Name = "cbGroupement"
        Me.cbGroupement.Size = New System.Drawing.Size(120, 21)
        Me.cbGroupement.TabIndex = 13
        '
        'lblWarning2018
        '
        Me.lblWarning2018.BackColor = System.Drawing.Color.Red
        Me.lblWarning2018.ForeColor = System.Drawing.Color.White
        Me.lblWarning2018.Location = New System.Drawing.Point(227, 398)
        Me.lblWarning2018.Name = "lblWarning2018"
        Me.lblWarning2018.Size = New System.Drawing.Size(210, 35)
        Me.lblWarning2018.TabIndex = 14
        Me.lblWarning2018.Text = "Les fonctions de clôture ne seront disponiques qu'à partir du 1er janvier 2018"
        '
        'pbCheckInfo
        '
        Me.pbCheckInfo.BackColor = System.Drawing.Color.Transparent
        Me.pbCheckInfo.InitialImage = Nothing
        Me.pbCheckInfo.Location = New System.Drawing.Point(61, -1)
        Me.pbCheckInfo.Name = "pbCheckInfo"
        Me.pbCheckInfo.Size = New System.Drawing.Size(16, 16)
        Me.pbCheckInfo.TabIndex = 1
        Me.pbCheckInfo.TabStop = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ErrorProvider2
        '
        Me.ErrorProvider2.ContainerControl = Me
        '
        'frmClotureFiscale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(617, 453)
        Me.MinimumSize = New System.Drawing.Size(625, 476)
        Me.Name = "frmClotureFiscale"
        Me.Text = "Clôture fiscale"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPeriode.ResumeLayout(False)
        Me.gbPeriode.PerformLayout()
        Me.gbExerciceFiscal.ResumeLayout(False)
        Me.gbExerciceFiscal.PerformLayout()
        CType(Me.pbCheckInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbExerciceFiscal As System.Windows.Forms.GroupBox
    Friend WithEvents rbPrecedent As System.Windows.Forms.RadioButton
    Friend WithEvents rbActuel As System.Windows.Forms.RadioButton
    Friend WithEvents lblExerciceInfo As System.Windows.Forms.Label
    Friend WithEvents gbPeriode As System.Windows.Forms.GroupBox
    Friend WithEvents rbAnnee As System.Windows.Forms.RadioButton
    Friend WithEvents rbMois As System.Windows.Forms.RadioButton
    Friend WithEvents rbJour As System.Windows.Forms.RadioButton
    Friend WithEvents btCloture As System.Windows.Forms.Button
    Friend WithEvents chkHideClosed As System.Windows.Forms.CheckBox
    Friend WithEvents cbGroupement As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWarning2018 As System.Windows.Forms.Label
    Friend WithEvents pbCheckInfo As PictureBox
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents ErrorProvider2 As ErrorProvider
End Class
