' Shows a modal dialog with three radio buttons for a period type and reports the choice.
' ShowDialog checks the button that matches the value passed in, then shows the form. The validate
' button's handler copies the checked button back into Periode, and Result returns it once the
' dialog closes.
Imports Syvoza.slCommun

Public Class frmGetPeriode
    Private Periode As slCommun.defs.TypePeriodeEnum

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A value that matches none of the three cases leaves the radio buttons unchanged.
    ''' </summary>
    Public Function ShowDialog(ByVal per As Syvoza.slCommun.defs.TypePeriodeEnum) As DialogResult
        Me.Periode = per
        Select Case Periode
            Case defs.TypePeriodeEnum.tpJours
                rbJours.Checked = True
            Case defs.TypePeriodeEnum.tpMois
                rbMois.Checked = True
            Case defs.TypePeriodeEnum.tpAnnees
                rbAnnee.Checked = True
        End Select
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Only this handler and ShowDialog assign Periode, so a dialog closed any other way makes
    ''' Result return the value given to ShowDialog.
    ''' </summary>
    Private Sub btValid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btValid.Click
        If rbJours.Checked Then Periode = defs.TypePeriodeEnum.tpJours
        If rbMois.Checked Then Periode = defs.TypePeriodeEnum.tpMois
        If rbAnnee.Checked Then Periode = defs.TypePeriodeEnum.tpAnnees
    End Sub

    Public ReadOnly Property Result() As Syvoza.slCommun.defs.TypePeriodeEnum
        Get
            Return Periode
        End Get
    End Property
End Class
