<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatRemisesArt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatRemisesArt))
        Me.lblQuantiteVendueAuPrixDeVenteActuel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblQPVActuel = New System.Windows.Forms.Label()
        Me.lblQPVRemise = New System.Windows.Forms.Label()
        Me.lblPQttRemise = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblPVRemise = New System.Windows.Forms.Label()
        Me.lblPVMActuel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblPPVRemise = New System.Windows.Forms.Label()
        Me.btClose = New System.Windows.Forms.Button()
        Me.lblCodeBarre = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblPVTAuPVActuel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblPVTIncluantRemise = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblCout = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblQuantiteVendueAuPrixDeVenteActuel
        '
        resources.ApplyResources(Me.lblQuantiteVendueAuPrixDeVenteActuel, "lblQuantiteVendueAuPrixDeVenteActuel")
        Me.lblQuantiteVendueAuPrixDeVenteActuel.Name = "lblQuantiteVendueAuPrixDeVenteActuel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblQPVActuel
        '
        resources.ApplyResources(Me.lblQPVActuel, "lblQPVActuel")
        Me.lblQPVActuel.Name = "lblQPVActuel"
        '
        'lblQPVRemise
        '
        resources.ApplyResources(Me.lblQPVRemise, "lblQPVRemise")
        Me.lblQPVRemise.Name = "lblQPVRemise"
        '
        'lblPQttRemise
        '
        resources.ApplyResources(Me.lblPQttRemise, "lblPQttRemise")
        Me.lblPQttRemise.Name = "lblPQttRemise"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'lblPVRemise
        '
        resources.ApplyResources(Me.lblPVRemise, "lblPVRemise")
        Me.lblPVRemise.Name = "lblPVRemise"
        '
        'lblPVMActuel
        '
        resources.ApplyResources(Me.lblPVMActuel, "lblPVMActuel")
        Me.lblPVMActuel.Name = "lblPVMActuel"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'lblPPVRemise
        '
        resources.ApplyResources(Me.lblPPVRemise, "lblPPVRemise")
        Me.lblPPVRemise.Name = "lblPPVRemise"
        '
        'btClose
        '
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btClose, "btClose")
        Me.btClose.Name = "btClose"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'lblCodeBarre
        '
        resources.ApplyResources(Me.lblCodeBarre, "lblCodeBarre")
        Me.lblCodeBarre.Name = "lblCodeBarre"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblPVTAuPVActuel
        '
        resources.ApplyResources(Me.lblPVTAuPVActuel, "lblPVTAuPVActuel")
        Me.lblPVTAuPVActuel.Name = "lblPVTAuPVActuel"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'lblPVTIncluantRemise
        '
        resources.ApplyResources(Me.lblPVTIncluantRemise, "lblPVTIncluantRemise")
        Me.lblPVTIncluantRemise.Name = "lblPVTIncluantRemise"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'lblCout
        '
        resources.ApplyResources(Me.lblCout, "lblCout")
        Me.lblCout.Name = "lblCout"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'frmStatRemisesArt
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.Controls.Add(Me.lblCout)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblPVTAuPVActuel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblPVTIncluantRemise)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblCodeBarre)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.lblPPVRemise)
        Me.Controls.Add(Me.lblPVMActuel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblPVRemise)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblPQttRemise)
        Me.Controls.Add(Me.lblQPVRemise)
        Me.Controls.Add(Me.lblQPVActuel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblQuantiteVendueAuPrixDeVenteActuel)
        Me.Name = "frmStatRemisesArt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblQuantiteVendueAuPrixDeVenteActuel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblQPVActuel As System.Windows.Forms.Label
    Friend WithEvents lblQPVRemise As System.Windows.Forms.Label
    Friend WithEvents lblPQttRemise As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblPVRemise As System.Windows.Forms.Label
    Friend WithEvents lblPVMActuel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblPPVRemise As System.Windows.Forms.Label
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents lblCodeBarre As System.Windows.Forms.Label

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblPVTAuPVActuel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPVTIncluantRemise As System.Windows.Forms.Label

    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblCout As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
