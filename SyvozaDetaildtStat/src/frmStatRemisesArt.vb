' Shows one article's discount statistics in a dialog. It runs the stored procedure
' StatRemisesModeleArt for the article id and reads six output values back. It then fills the
' labels with quantities, totals, averages and percentages before the form is shown.
Imports Syvoza.slConnect
Imports Syvoza.slBase

Public Class frmStatRemisesArt
    Inherits frmBaseDlg

    ''' <summary>
    ''' Shadows the base ShowDialog so every label is filled before MyBase.ShowDialog opens the
    ''' form.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal idArt As Long) As DialogResult

        MyBase.SetIcon(My.Resources.StatVRemises_16)
        lblCodeBarre.Text = idArt.ToString

        Using cp As New cProcExec("StatRemisesModeleArt")
            cp.AddParam("idArt", idArt)
            ' Output parameters start at 0D and are read only after Exec.
            cp.AddParam("qttAvecRemise", 0D, ParameterDirection.Output)
            cp.AddParam("qttSansRemise", 0D, ParameterDirection.Output)
            cp.AddParam("PVTAvecRemise", 0D, ParameterDirection.Output)
            cp.AddParam("PVTSansRemise", 0D, ParameterDirection.Output)
            cp.AddParam("PVTNormal", 0D, ParameterDirection.Output)
            cp.AddParam("pvm", 0D, ParameterDirection.Output)

            cp.Exec()
            Dim qtt As Decimal = cp.DecParamValue("qttAvecRemise") + cp.DecParamValue("qttSansRemise")
            lblQPVActuel.Text = cp.DecParamValue("qttSansRemise").ToString
            lblQPVRemise.Text = cp.DecParamValue("qttAvecRemise").ToString

            Dim PVTAuPVActuel As Double = cp.DblParamValue("PVTSansRemise")
            Dim PVTRemise As Double = cp.DblParamValue("PVTAvecRemise")
            Dim PVTNormal As Double = cp.DblParamValue("PVTNormal")
            ' The current-price total adds PVTNormal; the discounted total swaps it for
            ' PVTAvecRemise. With 100, 50 and 40 this shows 150 and 140, and the cost is 10.
            lblPVTAuPVActuel.Text = (PVTAuPVActuel + PVTNormal).ToString("c")
            lblPVTIncluantRemise.Text = (PVTAuPVActuel + PVTRemise).ToString("c")
            lblCout.Text = (PVTNormal - PVTRemise).ToString("c")

            ' With no quantity, the averages would divide by zero, so both prices show the pvm
            ' output instead.
            If qtt = 0 Then
                lblPQttRemise.Text = "."
                lblPVMActuel.Text = cp.DblParamValue("pvm").ToString("c")
                lblPVRemise.Text = cp.DblParamValue("pvm").ToString("c")
                lblPPVRemise.Text = "0 %"
                GoTo Affichage
            End If

            ' For example, 3 discounted out of 12 sold gives 25 %.
            lblPQttRemise.Text = String.Format("({0:p})", cp.DecParamValue("qttAvecRemise") / qtt)
            lblPVMActuel.Text = ((PVTAuPVActuel + PVTNormal) / qtt).ToString("c")
            lblPVRemise.Text = ((PVTRemise + PVTAuPVActuel) / qtt).ToString("c")
            ' Guards the percentage division below against a zero denominator.
            If PVTAuPVActuel + PVTNormal = 0 Then
                lblPPVRemise.Text = "."   'gestion du cas prix =0 : on plante dans le calcul car div prix
                GoTo Affichage
            End If

            'le pvm original peut être 0 mais pvt non!!
            lblPPVRemise.Text = String.Format("({0:p})", 1 - (PVTRemise + PVTAuPVActuel) / (PVTAuPVActuel + PVTNormal))
        End Using

' Both early exits jump here, and leaving the Using block this way still disposes cp.
Affichage:
        Return MyBase.ShowDialog()
    End Function

End Class
