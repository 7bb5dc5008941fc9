' Collects print settings for a detailed statistics report in a modal dialog. ShowDialog keeps the
' caller's options object, adapts the controls to the statistic type and to whether comparison is
' allowed, then shows the form. ValidateForm, reached by OK or F5, writes the chosen orientation,
' comparison mode and chkDetailMag state into that object and closes the form. The orientation is
' kept between uses through gDialogOptMgr.
Imports Syvoza.slCommun.defs
Imports Syvoza.slBase.defs
Imports Syvoza.slBase

Public Class frmPrintStatDetOpt

    ''' <summary>
    ''' Set by ShowDialog and filled by ValidateForm, so ShowDialog must run before any validation.
    ''' </summary>
    Private printOpt As PrintStatOpt

    Friend Overloads Function ShowDialog(ByVal typeStat As TypeStatEnum, ByVal allowCompare As Boolean, ByRef options As PrintStatOpt) As DialogResult
        printOpt = options
        If allowCompare Then
            ' With a single element selected in gMagSelector, the checkbox is hidden, but
            ' ValidateForm still reads its Checked state.
            If gMagSelector.SelectedElemCount = 1 Then chkDetailMag.Visible = False
        Else
            gbPrintMode.Visible = False
        End If
        Select Case typeStat
            Case TypeStatEnum.tsACH
                rbDetail.Text = "&Détails achats"
                rbCompare.Text = "&Comparatif achats/stocks"
            Case TypeStatEnum.tsVTE
                rbDetail.Text = "&Détails ventes"
                rbCompare.Text = "&Comparatif ventes/stocks"
            Case TypeStatEnum.tsACV
                rbDetail.Text = "&Détails achats"
                rbCompare.Text = "&Comparatif achats/ventes/stocks"
            Case TypeStatEnum.tsVTA
                rbDetail.Text = "&Détails ventes"
                rbCompare.Text = "&Comparatif achats/ventes/stocks"
        End Select
        ' Set before the form shows, whatever the user later chooses.
        printOpt.printDetail = True
        Return MyBase.ShowDialog()
    End Function

    Protected Sub ValidateForm()
        UcPrinterList1.SetPrinter()
        printOpt.printOrientation = UcPrintOrientation.Orientation
        printOpt.compare = rbCompare.Checked
        printOpt.expandMag = chkDetailMag.Checked
        ' Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmPrintStatDetOpt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F5 : ValidateForm() : e.Handled = True
        End Select
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, "Orientation", CStr(CInt(UcPrintOrientation.Orientation)))
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        ' The orientation is stored as its integer text, and the default "2" is converted the same
        ' way.
        UcPrintOrientation.Orientation = CType(CInt(gDialogOptMgr.GetOption(Me, "Orientation", "2")), EPrintMode)
    End Sub

End Class
