' A user control shows one article's statistics: a PA price, a PV price, two quantities and a
' TxMarque ratio. On load, the PA and TxMarque labels are hidden when Utils.CanViewPA refuses.
' SetTypeStat relabels or hides the quantity columns, and RefreshData fills every value from a
' cGridElemStat. Captions written by RefreshData replace those set by SetTypeStat, so the call
' made last decides the labels.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

Public Class ucDetStatArt
    Inherits slStVt.ucDetArt

    Private Sub ucDetStatArt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only visibility changes here, so RefreshData still writes PA and TxMarque values into
        ' the hidden labels.
        If Not Utils.CanViewPA() Then
            Me.lblPAText.Visible = False
            Me.lblPA.Visible = False
            Me.lblTxMarque.Visible = False
            Me.lblTxMarqueTxt.Visible = False
        End If
    End Sub

    Public Sub SetTypeStat(ByVal typeStat As TypeStatEnum)
        'Si achat
        If typeStat = TypeStatEnum.ACHAT Then
            Me.lblQte2.Visible = False
            Me.lblQte2T.Visible = False
            Me.lblQte1T.Text = "Qte. Stock:"
        End If
        'Si vente
        If typeStat = TypeStatEnum.VENTE Then
            Me.lblQte1.Visible = False
            Me.lblQte1T.Visible = False
            Me.lblQte2T.Text = "Qte. Stock:"
        End If
        'Si stock
        If typeStat = TypeStatEnum.STOCK Then
            Me.lblQte1T.Text = "Qte. Stock:"
            Me.lblQte2T.Text = "Qte. Vente:"
        End If
        'Si factu achat
        If typeStat = TypeStatEnum.FACTACHAT Then
            Me.lblQte1T.Text = "Qte. Achat:"
            Me.lblQte2T.Text = "Qte. Stock:"
        End If

    End Sub

    Friend Sub RefreshData(ByVal mode As ModeConsultStatEnum, ByVal elem As cGridElemStat)

        ' The mode picks which fields of elem feed the labels; a mode outside these three keeps
        ' the previous values but still recomputes the ratio.
        Select Case mode
            Case ModeConsultStatEnum.ACHAT
                Me.lblPA.Value = elem.saPAM
                Me.lblPV.Value = elem.saPVM
                Me.lblQte1T.Text = "Qte. Stock:"
                Me.lblQte2T.Text = "Qte. Vente:"
                ' Quantities pass through gGlobalOptions.QttValue before display, unlike the
                ' prices.
                Me.lblQte1.Value = slCommun.defs.gGlobalOptions.QttValue(elem.qtt)
                Me.lblQte2.Value = slCommun.defs.gGlobalOptions.QttValue(elem.svQtt)

            Case ModeConsultStatEnum.VENTE
                Me.lblPA.Value = elem.svPAM
                Me.lblPV.Value = elem.svPVM
                Me.lblQte1T.Text = "Qte. Achat:"
                Me.lblQte2T.Text = "Qte. Stock:"

                Me.lblQte1.Value = slCommun.defs.gGlobalOptions.QttValue(elem.saQtt)
                Me.lblQte2.Value = slCommun.defs.gGlobalOptions.QttValue(elem.qtt)

            Case ModeConsultStatEnum.STOCK
                Me.lblPA.Value = elem.pam
                Me.lblPV.Value = elem.pv
                Me.lblQte1T.Text = "Qte. Achat:"
                Me.lblQte2T.Text = "Qte. Vente:"

                Me.lblQte1.Value = slCommun.defs.gGlobalOptions.QttValue(elem.saQtt)
                Me.lblQte2.Value = slCommun.defs.gGlobalOptions.QttValue(elem.svQtt)

        End Select

        ' This must follow the assignments because the ratio is read back from the PA and PV
        ' labels.
        Call RefreshTaux()
    End Sub

    Public Sub CleanData()
        Me.lblPA.Value = Nothing
        Me.lblPV.Value = Nothing
        Me.lblQte1.Value = Nothing
        Me.lblQte2.Value = Nothing
        Me.lblTxMarque.Value = Nothing
    End Sub

    Private Sub RefreshTaux()
        Try
            ' A PA of 0 clears the ratio rather than dividing, and any conversion failure also
            ' clears it; for example, PA 8 and PV 10 give 1.25.
            Dim pa As Double = CDbl(Me.lblPA.Value)
            If pa = 0 Then
                Me.lblTxMarque.Value = Nothing
            Else
                Me.lblTxMarque.Value = CDbl(Me.lblPV.Value) / pa
            End If
        Catch ex As Exception
            Me.lblTxMarque.Value = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The ratio is not recomputed here, so TxMarque keeps its old value.
    ''' </summary>
    Public Sub SetPA(ByVal value As Decimal)
        Me.lblPA.Value = value
    End Sub

    ''' <summary>
    ''' The PA labels stay visible.
    ''' </summary>
    Public Sub HideData()
        Me.lblQte1.Visible = False
        Me.lblQte1T.Visible = False
        Me.lblQte2.Visible = False
        Me.lblQte2T.Visible = False
        Me.lblPV.Visible = False
        Me.lblPVText.Visible = False
        Me.lblTxMarque.Visible = False
        Me.lblTxMarqueTxt.Visible = False
    End Sub
End Class

Friend Enum ModeConsultStatEnum
    ACHAT
    VENTE
    STOCK
End Enum
