<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDetStatArt
    Inherits slStVt.ucDetArt

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de formulaires Windows
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblQte2 As C1.Win.C1Input.C1Label
    Friend WithEvents lblQte2T As System.Windows.Forms.Label
    Friend WithEvents lblQte1 As C1.Win.C1Input.C1Label
    Friend WithEvents lblPV As C1.Win.C1Input.C1Label
    Friend WithEvents lblPA As C1.Win.C1Input.C1Label
    Friend WithEvents lblTxMarque As C1.Win.C1Input.C1Label
    Friend WithEvents lblQte1T As System.Windows.Forms.Label
    Friend WithEvents lblTxMarqueTxt As System.Windows.Forms.Label
    Friend WithEvents lblPAText As System.Windows.Forms.Label
    Friend WithEvents lblPVText As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur de formulaires Windows
    'Elle peut être modifiée à l'aide du Concepteur de formulaires Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDetStatArt))
        Me.lblQte2 = New C1.Win.C1Input.C1Label()
        Me.lblQte2T = New System.Windows.Forms.Label()
        Me.lblQte1 = New C1.Win.C1Input.C1Label()
        Me.lblPV = New C1.Win.C1Input.C1Label()
        Me.lblPA = New C1.Win.C1Input.C1Label()
        Me.lblTxMarque = New C1.Win.C1Input.C1Label()
        Me.lblQte1T = New System.Windows.Forms.Label()
        Me.lblTxMarqueTxt = New System.Windows.Forms.Label()
        Me.lblPAText = New System.Windows.Forms.Label()
        Me.lblPVText = New System.Windows.Forms.Label()
        Me.gbDet.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.lblQte2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblQte1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblPV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblPA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTxMarque, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblScatText
        '
        resources.ApplyResources(Me.lblScatText, "lblScatText")
        '
        'lblFourn
        '
        resources.ApplyResources(Me.lblFourn, "lblFourn")
        '
        'lblTailleText
        '
        resources.ApplyResources(Me.lblTailleText, "lblTailleText")
        '
        'lblCoulText
        '
        resources.ApplyResources(Me.lblCoulText, "lblCoulText")
        '
        'lblSCat
        '
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        '
        'lblTaille
        '
        resources.ApplyResources(Me.lblTaille, "lblTaille")
        '
        'lblLongText
        '
        resources.ApplyResources(Me.lblLongText, "lblLongText")
        '
        'lblCateg
        '
        resources.ApplyResources(Me.lblCateg, "lblCateg")
        '
        'lblModText
        '
        resources.ApplyResources(Me.lblModText, "lblModText")
        '
        'lblCritText
        '
        resources.ApplyResources(Me.lblCritText, "lblCritText")
        '
        'lblCrit
        '
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        '
        'lblCatText
        '
        resources.ApplyResources(Me.lblCatText, "lblCatText")
        '
        'lblObs
        '
        resources.ApplyResources(Me.lblObs, "lblObs")
        '
        'lblObsText
        '
        resources.ApplyResources(Me.lblObsText, "lblObsText")
        '
        'lblEAN
        '
        resources.ApplyResources(Me.lblEAN, "lblEAN")
        '
        'lblEANText
        '
        resources.ApplyResources(Me.lblEANText, "lblEANText")
        '
        'lblCodeB
        '
        resources.ApplyResources(Me.lblCodeB, "lblCodeB")
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.C1Sizer1.Controls.Add(Me.lblQte2)
        Me.C1Sizer1.Controls.Add(Me.lblQte1)
        Me.C1Sizer1.Controls.Add(Me.lblPV)
        Me.C1Sizer1.Controls.Add(Me.lblPA)
        Me.C1Sizer1.Controls.Add(Me.lblTxMarque)
        Me.C1Sizer1.Controls.Add(Me.lblQte2T)
        Me.C1Sizer1.Controls.Add(Me.lblQte1T)
        Me.C1Sizer1.Controls.Add(Me.lblTxMarqueTxt)
        Me.C1Sizer1.Controls.Add(Me.lblPAText)
        Me.C1Sizer1.Controls.Add(Me.lblPVText)
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblObsText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblObs, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCritText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblModText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCoulText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTailleText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblScatText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCatText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblFournText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCBText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCrit, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCateg, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblLongText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTaille, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblSCat, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblFourn, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblLong, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCoul, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblMod, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblCodeB, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblEANText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblEAN, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPVText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPAText, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTxMarqueTxt, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblQte1T, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblQte2T, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblTxMarque, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPA, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblPV, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblQte1, 0)
        Me.C1Sizer1.Controls.SetChildIndex(Me.lblQte2, 0)
        '
        'lblCBText
        '
        resources.ApplyResources(Me.lblCBText, "lblCBText")
        '
        'lblMod
        '
        resources.ApplyResources(Me.lblMod, "lblMod")
        '
        'lblFournText
        '
        resources.ApplyResources(Me.lblFournText, "lblFournText")
        '
        'lblCoul
        '
        resources.ApplyResources(Me.lblCoul, "lblCoul")
        '
        'lblLong
        '
        resources.ApplyResources(Me.lblLong, "lblLong")
        '
        'lblQte2
        '
        Me.lblQte2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblQte2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblQte2, "lblQte2")
        Me.lblQte2.Name = "lblQte2"
        '
        'lblQte2T
        '
        Me.lblQte2T.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblQte2T, "lblQte2T")
        Me.lblQte2T.Name = "lblQte2T"
        '
        'lblQte1
        '
        Me.lblQte1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblQte1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblQte1, "lblQte1")
        Me.lblQte1.Name = "lblQte1"
        '
        'lblPV
        '
        Me.lblPV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPV.DataType = GetType(Decimal)
        Me.lblPV.ForeColor = System.Drawing.Color.Navy
        resources.ApplyResources(Me.lblPV, "lblPV")
        Me.lblPV.Name = "lblPV"
        '
        'lblPA
        '
        Me.lblPA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPA.DataType = GetType(Decimal)
        Me.lblPA.ForeColor = System.Drawing.Color.Navy
        resources.ApplyResources(Me.lblPA, "lblPA")
        Me.lblPA.Name = "lblPA"
        '
        'lblTxMarque
        '
        Me.lblTxMarque.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTxMarque.DataType = GetType(Decimal)
        Me.lblTxMarque.ForeColor = System.Drawing.Color.Navy
        resources.ApplyResources(Me.lblTxMarque, "lblTxMarque")
        Me.lblTxMarque.Name = "lblTxMarque"
        '
        'lblQte1T
        '
        Me.lblQte1T.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblQte1T, "lblQte1T")
        Me.lblQte1T.Name = "lblQte1T"
        '
        'lblTxMarqueTxt
        '
        Me.lblTxMarqueTxt.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblTxMarqueTxt, "lblTxMarqueTxt")
        Me.lblTxMarqueTxt.Name = "lblTxMarqueTxt"
        '
        'lblPAText
        '
        Me.lblPAText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblPAText, "lblPAText")
        Me.lblPAText.Name = "lblPAText"
        '
        'lblPVText
        '
        Me.lblPVText.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.lblPVText, "lblPVText")
        Me.lblPVText.Name = "lblPVText"
        '
        'ucDetStatArt
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "ucDetStatArt"
        Me.gbDet.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.lblQte2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblQte1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblPV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblPA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTxMarque, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
