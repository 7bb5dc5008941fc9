Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBaseGrid.frmBaseRech
Imports Syvoza.slCommun.cGridColDesc
Imports Syvoza.slTools
Imports Syvoza.slStVt
Imports Syvoza.slBase
Imports Syvoza.slStock.defs
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slBaseGrid
Imports Syvoza.slStock
Imports Syvoza.slBons
Imports Syvoza.slBase.defs
Imports Syvoza.slTools.StringUtils
Imports Syvoza.slCommun.win32
Imports Syvoza.slCommun.frmList
Imports Syvoza.slTools.ListItem
Imports Syvoza.slConnect


Partial Public Class frmStatRecherche
	Inherits frmBaseRech

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If Not Me.DesignMode Then
            ' Initialize Filter UserControl
            With szDialog
                .Controls.Remove(UcProdFilter1)
            End With
            If MyPoste.LoadSimpleProductFilter Then
                Me.UcProdFilter1 = New ucProdFilterQuick(UcProdFilter1)
            Else
                Me.UcProdFilter1 = New ucProdFilter(UcProdFilter1)
            End If
            szDialog.Controls.Add(UcProdFilter1)
        End If

        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ' Initialisation des propriétés du GRID
        MyBase.ColList = _myColList
        Me.fixedRows = 2
        Me.firstSortCol = 3
        Me.lastSortCol = 6
        Me.modelCol = 39
        Me.supportPrintingDetail = True

        UcGCFilter1.ExtendGCOptions()
        MyBase.RequiredAccess = UserAccess.Stat

    End Sub

#End Region

#Region " Variables et Constantes "

    Public Function ShowDialog(ByVal typeStat As slCommun.defs.TypeStatEnum) As DialogResult
        Me._typeStat = typeStat
        ' Configure les contrôles pour le client
        Me.btClient.Visible = False
        Me.lblClients.Visible = False
        Me.chkArticlesNonVendus.Visible = False
        Me.chkArticlesNonVendusAvecStocks.Visible = False
        Select Case typeStat
            Case slCommun.defs.TypeStatEnum.Achats
                Me.Text = My.Resources.Txt_Statistiques_achats
                ucDateVSel.Visible = False
                Me.SetIcon(My.Resources.StatA_16)
                UcProdFilter1.AllowZeroBarCode = False
                UcGCFilter1.Visible = False
                lblGCFilter.Visible = False
                gbOptions.Visible = False
            Case slCommun.defs.TypeStatEnum.Ventes
                Me.Text = My.Resources.Txt_Statistiques_ventes
                ucDateASel.Visible = False
                Me.SetIcon(My.Resources.StatV_16)
                UcProdFilter1.AllowZeroBarCode = True
                Me.chkArticlesNonVendus.Visible = True
                Me.chkArticlesNonVendusAvecStocks.Visible = True
                chkStatAExcludeRetro.Visible = False
            Case slCommun.defs.TypeStatEnum.AchatsVentes
                Me.Text = My.Resources.Txt_Comparatif_achat_vente_sur_la_base_des_achats
                ucDateASel.TitleBold = True
                Me.SetIcon(My.Resources.StatAV_16)
                UcProdFilter1.AllowZeroBarCode = False
            Case slCommun.defs.TypeStatEnum.VentesAchats
                Me.Text = My.Resources.Txt_Comparatif_achat_vente_sur_la_base_des_ventes
                ucDateVSel.TitleBold = True
                Me.SetIcon(My.Resources.statVA_16)
                UcProdFilter1.AllowZeroBarCode = True
        End Select
        If Not slCommun.Utils.CanUsePR Then
            UcGCFilter1.Visible = False
            lblGCFilter.Visible = False
        End If

        UpdateVendeurVisibility()

        _colGroupValues = New Dictionary(Of ColMenu, Boolean)
        For Each col As ColMenu In [Enum].GetValues(GetType(ColMenu))
            _colGroupValues.Add(col, False)
        Next

        Return MyBase.ShowDialog()
    End Function
    Private _colGroupValues As Dictionary(Of ColMenu, Boolean)
    Private _printCompare As Boolean = False
    Protected _printDetailOpt As New PrintStatOpt
    Private _typeStat As slCommun.defs.TypeStatEnum
    Private _idVendeur As Integer = -1
    Private _idClient As Integer = -1
    Private _lstClient As New Dictionary(Of Integer, String)
    Private _pvtDivers As Double = 0
    Private _patDivers As Double = 0
    Private _hashModCrit As New Dictionary(Of Integer, String)
    Private _catlist As New List(Of Integer)
    Private _fournList As New List(Of Integer)
    Private _completeKeyList As New List(Of Long)
    Private _myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) From {
       New cGridColDesc("Numéro", cGridColDesc.gridColType.intType),
       New cGridColDesc("Code EAN", cGridColDesc.gridColType.strType),
       New cGridColDesc("Image", cGridColDesc.gridColType.imgType, 1),
       New cGridColDesc("Fournisseur", cGridColDesc.gridColType.strType, 1),
       New cGridColDesc("Catégorie", cGridColDesc.gridColType.strType),
       New cGridColDesc("Sous catégorie", cGridColDesc.gridColType.strType),
       New cGridColDesc("Modèle", cGridColDesc.gridColType.strType),
       New cGridColDesc("Couleur", cGridColDesc.gridColType.strType),
       New cGridColDesc("Taille", cGridColDesc.gridColType.strType),
       New cGridColDesc("Longueur", cGridColDesc.gridColType.strType),
       New cGridColDesc("Critères", cGridColDesc.gridColType.strType, 1),
       New cGridColDesc("Observation", cGridColDesc.gridColType.strType, 1),
       New cGridColDesc("Référence", cGridColDesc.gridColType.strType, 1),
       New cGridColDesc("Magasin", cGridColDesc.gridColType.strType, 1),
       New cGridColDesc("Achat", cGridColDesc.gridColType.int2Type, 3),
       New cGridColDesc("Rétro", cGridColDesc.gridColType.int2Type, 3),
       New cGridColDesc("Vente", cGridColDesc.gridColType.int2Type, 3),
       New cGridColDesc("Stock", cGridColDesc.gridColType.int2Type, 3),
       New cGridColDesc("Sem.", GetType(Double), "#,#0.0", 1),
       New cGridColDesc("Ratio V/A", cGridColDesc.gridColType.pctType, 1),
       New cGridColDesc("P. Moyen", cGridColDesc.gridColType.curType, 1),
       New cGridColDesc("P. Total", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("P.V. Total", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("Marge", cGridColDesc.gridColType.coeffType, 1),
       New cGridColDesc("1er achat", cGridColDesc.gridColType.datType, 1),
       New cGridColDesc("Dernier achat", cGridColDesc.gridColType.datType, 1),
       New cGridColDesc("Qte. Dern.", cGridColDesc.gridColType.int2Type, 1),
       New cGridColDesc("P. Moyen", cGridColDesc.gridColType.curType, 1),
       New cGridColDesc("C.A. TTC", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("P.A. Total", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("Marge", cGridColDesc.gridColType.coeffType, 3),
       New cGridColDesc("Remise Montant", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("Remise", cGridColDesc.gridColType.pctType, 1),
       New cGridColDesc("C.A. HT", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("Gain", cGridColDesc.gridColType.curType, 1),
       New cGridColDesc("1ere vente", cGridColDesc.gridColType.datType, 1),
       New cGridColDesc("Dernière vente", cGridColDesc.gridColType.datType, 1),
       New cGridColDesc("Montant", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("PV", cGridColDesc.gridColType.curType, 3),
       New cGridColDesc("idMod", cGridColDesc.gridColType.keyType, 1),
       New cGridColDesc("idCat", cGridColDesc.gridColType.keyType, 1),
       New cGridColDesc("idFourn", cGridColDesc.gridColType.keyType, 1),
       New cGridColDesc("idMag", cGridColDesc.gridColType.keyType, 1)
        }

#End Region
#Region " Variables et constantes "

    Friend WithEvents dvZoomStatV As C1.Data.C1DataView
    Friend WithEvents DSZoomStat As C1.Data.C1DataSet
    Friend WithEvents dvZoomStock As C1.Data.C1DataView
    Friend WithEvents dvZoomStatVVendeur As C1.Data.C1DataView
    Friend WithEvents dvZoomStatA As C1.Data.C1DataView
    Friend WithEvents UcGCFilter1 As slCommun.ucGCFilter
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btClient As System.Windows.Forms.Button
    Friend WithEvents lblClients As System.Windows.Forms.Label
    Friend WithEvents btPostFilter As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbGroupement As System.Windows.Forms.ComboBox
    Friend WithEvents lblGCFilter As System.Windows.Forms.Label


    Friend WithEvents chkArticlesNonVendusAvecStocks As System.Windows.Forms.CheckBox
    Friend WithEvents chkArticlesNonVendus As System.Windows.Forms.CheckBox
    Friend WithEvents chkDetailMag As System.Windows.Forms.CheckBox
    Friend WithEvents dvRechStat As C1.Data.C1DataView
    Friend WithEvents chkStatAExcludeRetro As System.Windows.Forms.CheckBox

    Public listGroup() As ListItem = New ListItem() {
             New ListItem("Aucun", StatFourn.TypeGrp.PasTriParFournisseur), New ListItem("Fournisseurs", StatFourn.TypeGrp.TriParFournisseur), New ListItem("Fournisseurs / Catégories", StatFourn.TypeGrp.TriFournisseurCategorie), New ListItem("Catégories", StatFourn.TypeGrp.TriParCategorie), New ListItem("Catégories/Fournisseurs", StatFourn.TypeGrp.TriCategorieFournisseur)
    }
    Public listGroupHideFourn() As ListItem = New ListItem() {New ListItem("Aucun", StatFourn.TypeGrp.PasTriParFournisseur), New ListItem("Catégories", StatFourn.TypeGrp.TriParCategorie)}

    Private WithEvents frmS As New slTools.frmStatus
#End Region

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        UcProdFilter1.Init(False)
        cbGroupement.DisplayMember = "Value"
        cbGroupement.ValueMember = "ID"
        If slCommun.Utils.CanShowFourn() Then
            cbGroupement.DataSource = listGroup
        Else
            cbGroupement.DataSource = listGroupHideFourn
        End If
        fgResult.SubtotalPosition = SubtotalPositionEnum.AboveData
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.ColList(3).Visible = slCommun.Utils.CanShowFourn()
        MyBase.PrepareGrid()

        Dim hdrRow As C1.Win.C1FlexGrid.Row = fgResult.Rows(0)
        hdrRow.AllowMerging = True
        hdrRow.TextAlign = TextAlignEnum.CenterCenter
        hdrRow.Style.Font = New System.Drawing.Font(hdrRow.Style.Font, System.Drawing.FontStyle.Bold)

        Dim rg As CellRange = fgResult.GetCellRange(0, 0, 0, 12)
        rg.Data = "Désignation"
        rg = fgResult.GetCellRange(0, 14, 0, 19)
        rg.Data = "Qte."
        rg = fgResult.GetCellRange(0, 20, 0, 26)
        rg.Data = "Achats"
        rg = fgResult.GetCellRange(0, 27, 0, 36)
        rg.Data = "Ventes"
        rg = fgResult.GetCellRange(0, 37, 0, 38)
        rg.Data = "Stocks"

        If _typeStat <> slCommun.defs.TypeStatEnum.Achats Then
            fgResult.Cols(16).Visible = True
            fgResult.Cols(27).Visible = True
            fgResult.Cols(28).Visible = True
            fgResult.Cols(20).Visible = slCommun.Utils.CanViewPA()
            fgResult.Cols(21).Visible = slCommun.Utils.CanViewPA()
            MyBase.AddAverageCol(27, 28, 16)
        End If
        If _typeStat <> slCommun.defs.TypeStatEnum.Ventes Then
            fgResult.Cols(14).Visible = True
            fgResult.Cols(20).Visible = slCommun.Utils.CanViewPA()
            fgResult.Cols(21).Visible = slCommun.Utils.CanViewPA()
            MyBase.AddAverageCol(20, 21, 14)
            MyBase.AddAverageCol(23, 22, 21)
        End If
        If _typeStat = slCommun.defs.TypeStatEnum.AchatsVentes OrElse _typeStat = slCommun.defs.TypeStatEnum.VentesAchats Then
            fgResult.Cols(19).Visible = slCommun.Utils.CanViewPA()
            MyBase.AddAverageCol(19, 16, 14)
        End If

        DisplayNoCumulCols()
        PrepareGrid2()
        fgResult.AutoSizeCols()
    End Sub

    Private Sub PrepareGrid2()
        If _typeStat <> slCommun.defs.TypeStatEnum.Achats Then
            fgResult.Cols(30).Visible = slCommun.Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.Marge)
            fgResult.Cols(35).Visible = _colGroupValues(ColMenu.PremierAchatVente)
            fgResult.Cols(36).Visible = _colGroupValues(ColMenu.DernierAchatVenteStock)
            fgResult.Cols(18).Visible = _colGroupValues(ColMenu.SemainesStock) AndAlso _colGroupValues(ColMenu.Stocks)
            fgResult.Cols(33).Visible = slCommun.Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.CA)
            fgResult.Cols(34).Visible = slCommun.Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.CA)
            fgResult.Cols(32).Visible = _colGroupValues(ColMenu.Remise)
        End If
        If _typeStat <> slCommun.defs.TypeStatEnum.Ventes Then
            fgResult.Cols(23).Visible = slCommun.Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.Marge)
            fgResult.Cols(24).Visible = _colGroupValues(ColMenu.PremierAchatVente)
            fgResult.Cols(25).Visible = _colGroupValues(ColMenu.DernierAchatVenteStock)
            fgResult.Cols(26).Visible = _colGroupValues(ColMenu.DernierAchatVenteStock)
        End If
        fgResult.Cols(17).Visible = _colGroupValues(ColMenu.Stocks)
        fgResult.Cols(37).Visible = slCommun.Utils.CanViewPA() AndAlso _colGroupValues(ColMenu.Stocks)
        fgResult.Cols(38).Visible = _colGroupValues(ColMenu.Stocks)
        fgResult.Cols(10).Visible = _colGroupValues(ColMenu.Critères)
        fgResult.Cols(11).Visible = _colGroupValues(ColMenu.Observation)
        fgResult.Cols(12).Visible = _colGroupValues(ColMenu.Reference)
        fgResult.AutoSizeCols()
    End Sub

    Private Sub DisplayNoCumulCols()
        fgResult.Cols("Numéro").Visible = chkNoCumul.Checked
        fgResult.Cols("Code EAN").Visible = chkNoCumul.Checked And MyPoste.ShowEAN
        fgResult.Cols("Couleur").Visible = chkNoCumul.Checked
        fgResult.Cols("Taille").Visible = chkNoCumul.Checked
        fgResult.Cols("Longueur").Visible = chkNoCumul.Checked
    End Sub
End Class
