' Dialog that asks for an amount and, when the caller passes a coefficient array, shows a
' seven-row grid whose column 1 values are copied back into that array. The grid values and the
' apply-all checkbox persist through gDialogOptMgr in the option overrides, so a saved checked
' state hides the grid.
Imports Syvoza.slBase

Public Class frmCalculObjCoef
    Public Shadows Function ShowDialog(ByVal title As String, ByRef CoefData() As Double, ByRef montant As Double) As DialogResult
        Dim i As Integer
        Dim ret As DialogResult = Windows.Forms.DialogResult.OK

        lblTitle.Text = title
        tbMontant.Value = 0
        Me.ActiveControl = tbMontant
        tbMontant.SelectAll()
        If CoefData Is Nothing Then
            fgRepart.Visible = False
            chkApplyAll.Visible = False
            ret = MyBase.ShowDialog()
        Else
            If chkApplyAll.Checked Then
                fgRepart.Visible = False
                chkApplyAll.Visible = False
                ret = MyBase.ShowDialog()
            Else
                fgRepart.Visible = True
                chkApplyAll.Visible = True
                ret = MyBase.ShowDialog()
            End If
            ' Copied whatever the dialog result, so CoefData needs at least seven elements; grid
            ' rows 1 to 7 map to indices 0 to 6.
            For i = 1 To 7
                CoefData(i - 1) = fgRepart(1, i)
            Next
        End If
        ' The amount is written back even when ret is Cancel.
        montant = tbMontant.Value
        Return ret
    End Function

    Private Sub frmCalculObjCoef_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' Escape cancels only while the amount box has focus, so Escape elsewhere, such as
                ' in the grid, leaves the form open.
                If Me.ActiveControl Is tbMontant Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case Keys.F8
                Me.DialogResult = Windows.Forms.DialogResult.OK
        End Select
    End Sub

    Private Sub tbMontant_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbMontant.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves on to the grid when it is shown; otherwise it commits the typed text and
            ' closes with OK.
            If fgRepart.Visible Then
                Me.ActiveControl = fgRepart
            Else
                tbMontant.ValidateText()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            e.Handled = True
        End If
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        Dim i As Integer
        MyBase.SaveDialogOptions()
        For i = 1 To 7
            gDialogOptMgr.SetOption(Me, "Jour" & i, fgRepart(1, i))
        Next
        gDialogOptMgr.SetOption(Me, chkApplyAll)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        Dim i As Integer
        MyBase.LoadDialogOptions()
        For i = 1 To 7
            ' Missing options default to "1", so each day starts with a coefficient of 1.
            fgRepart(1, i) = CDbl(gDialogOptMgr.GetOption(Me, "Jour" & i, "1"))
        Next
        gDialogOptMgr.GetOption(Me, chkApplyAll, False)
    End Sub
End Class
