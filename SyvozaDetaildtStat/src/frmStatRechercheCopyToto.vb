' Designer-managed half of a statistics search form derived from frmBaseRech: it disposes the
' component container and declares the form's state fields (statistic type, current and zoom data
' views, print model id, column-group flags, search-cancel flag) plus the ucStat control.
Imports System.ComponentModel
Imports System.Transactions
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports C1.Win.C1Input
Imports C1.Win.C1List


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmStatRechercheCopyToto
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally so the base form is still disposed even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

#Region "Membres"
    Private _typeStat As defs.TypeStatEnum
    Private _currentDv As C1.Data.C1DataView
    Private _currentZoomDv As C1.Data.C1DataView
    Private _idModPrint As Integer
    Private idGroup As Integer
    Private _viewsWithDerniereCommande As List(Of String)
    Private _has_stock_entrepot_filled As Boolean


#Region "ColGroup"
    Private _colGroupValues As Dictionary(Of ColMenu, Boolean)

#End Region

    Private _SearchCancel As Boolean


#End Region

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class attach to ucStat's events.
    ''' </summary>
    Friend WithEvents ucStat As ucCTLStat
End Class
