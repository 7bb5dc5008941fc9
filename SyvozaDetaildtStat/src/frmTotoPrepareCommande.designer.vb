<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTotoPrepareCommande
    Inherits Syvoza.slBase.frmBaseDlg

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
        Me.rbFournisseur = New System.Windows.Forms.RadioButton()
        Me.rbInterne = New System.Windows.Forms.RadioButton()
        Me.lblFournDisabled = New System.Windows.Forms.Label()
        Me.lblInterneDisabled = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDepot = New System.Windows.Forms.Label()
        Me.cbDepot = New System.Windows.Forms.ComboBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbSeuilStock = New C1.Win.C1Input.C1NumericEdit()
        Me.chkSendMailFourn = New System.Windows.Forms.CheckBox()
        Me.chkSendMailMag = New System.Windows.Forms.CheckBox()
        CType(Me.tbSeuilStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbFournisseur
        '
        Me.rbFournisseur.AutoSize = True
        Me.rbFournisseur.Location = New System.Drawing.Point(54, 84)
        Me.rbFournisseur.Name = "rbFournisseur"
        Me.rbFournisseur.Size = New System.Drawing.Size(79, 17)
        Me.rbFournisseur.TabIndex = 3
        Me.rbFournisseur.TabStop = True
        Me.rbFournisseur.Text = "Fournisseur"
        Me.rbFournisseur.UseVisualStyleBackColor = True
        '
        'rbInterne
        '
        Me.rbInterne.AutoSize = True
        Me.rbInterne.Location = New System.Drawing.Point(54, 175)
        Me.rbInterne.Name = "rbInterne"
        Me.rbInterne.Size = New System.Drawing.Size(58, 17)
        Me.rbInterne.TabIndex = 6
        Me.rbInterne.TabStop = True
        Me.rbInterne.Text = "Interne"
        Me.rbInterne.UseVisualStyleBackColor = True
        '
        'lblFournDisabled
        '
        Me.lblFournDisabled.Location = New System.Drawing.Point(144, 84)
        Me.lblFournDisabled.Name = "lblFournDisabled"
        Me.lblFournDisabled.Size = New System.Drawing.Size(258, 31)
        Me.lblFournDisabled.TabIndex = 2
        Me.lblFournDisabled.Text = "La selection de bon fournisseur est désactivée car votre recherche porte sur plusi" & _
            "eurs fournisseurs"
        '
        'lblInterneDisabled
        '
        Me.lblInterneDisabled.Location = New System.Drawing.Point(144, 177)
        Me.lblInterneDisabled.Name = "lblInterneDisabled"
        Me.lblInterneDisabled.Size = New System.Drawing.Size(279, 34)
        Me.lblInterneDisabled.TabIndex = 3
        Me.lblInterneDisabled.Text = "La selection de bon interne est désactivée car votre recherche ne contient pas l'a" & _
            "ffichage du stock d'un dépôt"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(225, 19)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Type de bon à créer"
        '
        'lblDepot
        '
        Me.lblDepot.Location = New System.Drawing.Point(85, 217)
        Me.lblDepot.Name = "lblDepot"
        Me.lblDepot.Size = New System.Drawing.Size(48, 18)
        Me.lblDepot.TabIndex = 5
        Me.lblDepot.Text = "Dépôt:"
        '
        'cbDepot
        '
        Me.cbDepot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDepot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDepot.FormattingEnabled = True
        Me.cbDepot.Location = New System.Drawing.Point(139, 214)
        Me.cbDepot.Name = "cbDepot"
        Me.cbDepot.Size = New System.Drawing.Size(121, 21)
        Me.cbDepot.TabIndex = 7
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(244, 245)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(100, 28)
        Me.btOK.TabIndex = 8
        Me.btOK.Text = "Valider"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(350, 245)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(73, 28)
        Me.btCancel.TabIndex = 9
        Me.btCancel.Text = "Annuler"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Seuil de stock "
        '
        'tbSeuilStock
        '
        Me.tbSeuilStock.AutoOpen = False
        Me.tbSeuilStock.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbSeuilStock.Calculator.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tbSeuilStock.Calculator.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.tbSeuilStock.Calculator.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.tbSeuilStock.FormatType = C1.Win.C1Input.FormatTypeEnum.StandardNumber
        Me.tbSeuilStock.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.tbSeuilStock.Location = New System.Drawing.Point(110, 7)
        Me.tbSeuilStock.Name = "tbSeuilStock"
        Me.tbSeuilStock.PostValidation.Inherit = C1.Win.C1Input.PostValidationInheritFlags.CaseSensitive
        Me.tbSeuilStock.Size = New System.Drawing.Size(88, 18)
        Me.tbSeuilStock.TabIndex = 1
        Me.tbSeuilStock.Tag = Nothing
        Me.tTip.SetToolTip(Me.tbSeuilStock, "La quantite a commander sera pré-remplie si le stock est inferieur à cette valeur" & _
                "")
        Me.tbSeuilStock.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None
        '
        'chkSendMailFourn
        '
        Me.chkSendMailFourn.AutoSize = True
        Me.chkSendMailFourn.Location = New System.Drawing.Point(91, 118)
        Me.chkSendMailFourn.Name = "chkSendMailFourn"
        Me.chkSendMailFourn.Size = New System.Drawing.Size(203, 17)
        Me.chkSendMailFourn.TabIndex = 4
        Me.chkSendMailFourn.Text = "Envoi de la commande au fournisseur"
        Me.chkSendMailFourn.UseVisualStyleBackColor = True
        '
        'chkSendMailMag
        '
        Me.chkSendMailMag.AutoSize = True
        Me.chkSendMailMag.Location = New System.Drawing.Point(91, 141)
        Me.chkSendMailMag.Name = "chkSendMailMag"
        Me.chkSendMailMag.Size = New System.Drawing.Size(191, 17)
        Me.chkSendMailMag.TabIndex = 5
        Me.chkSendMailMag.Text = "Envoi de la commande au magasin"
        Me.chkSendMailMag.UseVisualStyleBackColor = True
        '
        'frmTotoPrepareCommande
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(427, 276)
        Me.Controls.Add(Me.chkSendMailMag)
        Me.Controls.Add(Me.chkSendMailFourn)
        Me.Controls.Add(Me.tbSeuilStock)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.cbDepot)
        Me.Controls.Add(Me.lblDepot)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblInterneDisabled)
        Me.Controls.Add(Me.lblFournDisabled)
        Me.Controls.Add(Me.rbInterne)
        Me.Controls.Add(Me.rbFournisseur)
        Me.Name = "frmTotoPrepareCommande"
        Me.Text = "Préparation de commande"
        CType(Me.tbSeuilStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbFournisseur As System.Windows.Forms.RadioButton
    Friend WithEvents rbInterne As System.Windows.Forms.RadioButton
    Friend WithEvents lblFournDisabled As System.Windows.Forms.Label
    Friend WithEvents lblInterneDisabled As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDepot As System.Windows.Forms.Label
    Friend WithEvents cbDepot As System.Windows.Forms.ComboBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbSeuilStock As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents chkSendMailFourn As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendMailMag As System.Windows.Forms.CheckBox
End Class
