Imports Syvoza.slBase
Imports Syvoza.slStVt
Imports Syvoza.slCommun
Imports Syvoza.Detail

Public Class frmRepartCTL
#Region "Declarations"

    Public Sub New()
        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not MyBase.DesignMode Then
            ' The designer filter is detached and replaced by the variant this workstation asks
            ' for; assigning the WithEvents field moves the FilterChanged handler to the new
            ' control.
            Me.szFilter.Controls.Remove(UcProdFilter1)
            If defs.MyPoste.LoadSimpleProductFilter Then
                UcProdFilter1 = New ucProdFilterQuick(Me.UcProdFilter1)
            Else
                UcProdFilter1 = New ucProdFilter(Me.UcProdFilter1)
            End If
            Me.szFilter.Controls.Add(UcProdFilter1)
        End If
        Me.RequiredAccess = UserAccess.Invent
    End Sub

#End Region
#Region "Affichage"
    Public Overloads Function ShowDialog(ByVal typeDeBon As TypeBon) As System.Windows.Forms.DialogResult
        Me.Controls.Remove(Me.ucElemSel)
        ' The store selector is rebuilt on each call, so its selection mode is initialized again
        ' before showing.
        Me.ucElemSel = New ucMagSel(Me.ucElemSel)
        Me.Controls.Add(Me.ucElemSel)
        Me.ucElemSel.InitSelectionMode()
        Return MyBase.ShowDialog()
    End Function

    Private Sub CodeSQL()
    End Sub

#End Region
#Region "Loads et FilterChanged"

    Private Sub frmRepartCTL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Printing stays available if either print preview or a printer exists; only when both are
        ' missing is it disabled.
        If (Not defs.MyPoste.DispPrintPrev) AndAlso (Not Utils.HasPrinterInstalled()) Then
            Me.btPrint.Enabled = False
        End If
    End Sub

#End Region
#Region "Events Controles"

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
    End Sub

#End Region

End Class
