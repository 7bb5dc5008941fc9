' A filter dialog for a hit-parade statistic: it binds four combo boxes (criterion, category,
' sub-category, supplier) to data views, loads them, and preselects values from a StatFilterOpt.
' Each view gets an extra blank row with id 0 that stands for "no filter", and the data load
' excludes id 0 so this blank row is the only one. Choosing a category narrows the sub-category
' list through FillSCat. Pressing OK writes the chosen ids and display texts back into the stored
' options.
Imports C1.Data
Imports C1.Win.C1List
Imports Syvoza.slBase
Imports Syvoza.slCommun

Public Class frmFilterHitP

    Public Overloads Function ShowDialog(ByRef filterOpt As StatFilterOpt) As DialogResult

        Me.filterOpt = filterOpt

        cbCrit.DisplayMember = "nom"
        cbCrit.ValueMember = "id"
        cbCrit.DataSource = dvCrit
        cbCrit.RefreshCols()

        cbCat.DisplayMember = "nom"
        cbCat.ValueMember = "id"
        cbCat.DataSource = dvCat
        cbCat.RefreshCols()

        cbSCat.DisplayMember = "nom"
        cbSCat.ValueMember = "id"
        cbSCat.DataSource = dvSCat
        cbSCat.RefreshCols()
        cbSCat.Enabled = False
        cbSCat.SelectedValue = 0

        cbFourn.DisplayMember = "raison_sociale"
        cbFourn.ValueMember = "id"
        cbFourn.DataSource = dvFourn
        cbFourn.RefreshCols()

        ' The blank rows are added after the fill. The server-side conditions in BeforeFill keep
        ' id 0 out of the loaded data.
        DSStatAVHitParadeFilter.Fill()

        'add empty element (no segmentation)
        Dim nr As C1DataRow = dvFourn.AddNew()
        nr("id") = 0
        nr("raison_sociale") = " "
        nr("type") = 1
        nr.EndEdit()

        nr = dvCat.AddNew()
        nr("id") = 0
        nr("nom") = " "
        nr("idTVA") = 1
        nr.EndEdit()

        nr = dvSCat.AddNew()
        nr("id") = 0
        nr("nom") = " "
        nr("idCat") = 0
        nr.EndEdit()

        nr = dvCrit.AddNew()
        nr("id") = 0
        nr("nom") = " "
        nr.EndEdit()

        If gAdminOptMgr.HasRight(PosteAccess.OPT_PRIX_FOURN) Then
            cbFourn.Visible = False
            lblFourn.Visible = False
        End If

        rbAfficherTout.Checked = filterOpt.displayAll
        tbTopn.Value = filterOpt.topn

        ' Setting cbCat raises SelectedValueChanged, and FillSCat then resets cbSCat to 0. That is
        ' why cbSCat must be set after cbCat.
        cbFourn.SelectedValue = filterOpt.idFourn
        cbCrit.SelectedValue = filterOpt.idCrit
        cbCat.SelectedValue = filterOpt.idCat
        cbSCat.SelectedValue = filterOpt.idSCat


        Return MyBase.ShowDialog()

    End Function

    Private Sub FillSCat()

        If CInt(cbCat.SelectedValue) = 0 Then
            cbSCat.Enabled = False
        Else
            ' The blank row is located by its " " text. It gets the current category id so that it
            ' passes the idCat row filter. For example, choosing category 5 sets the blank row's
            ' idCat to 5, and "idCat=5" keeps it selectable.
            Dim row As Integer = dvSCat.Find(" ")
            Dim nr As C1DataRow = dvSCat(row)
            nr("idCat") = CInt(cbCat.SelectedValue)
            nr.EndEdit()

            dvSCat.RowFilter = "idCat=" & CInt(cbCat.SelectedValue)
            cbSCat.Enabled = True

        End If
        ' Every category change clears the sub-category choice back to the blank row.
        cbSCat.SelectedValue = 0
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click

        ' Names come from each combo's Text, so a blank choice stores " " with id 0.
        filterOpt.displayAll = rbAfficherTout.Checked
        filterOpt.topn = CInt(tbTopn.Value)
        filterOpt.idCat = CInt(cbCat.SelectedValue)
        filterOpt.idSCat = CInt(cbSCat.SelectedValue)
        filterOpt.idFourn = CInt(cbFourn.SelectedValue)
        filterOpt.idCrit = CInt(cbCrit.SelectedValue)
        filterOpt.nomCat = cbCat.Text
        filterOpt.nomSCat = cbSCat.Text
        filterOpt.nomFourn = cbFourn.Text
        filterOpt.nomCrit = cbCrit.Text

    End Sub

    Private Sub cbCat_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbCat.SelectedValueChanged
        ' A cleared selection (index -1) would make CInt of SelectedValue unreliable, so it is
        ' skipped.
        If cbCat.SelectedIndex = -1 Then
            Return
        End If

        FillSCat()

    End Sub

    Private Sub rbAfficherTout_CheckedChanged(sender As Object, e As EventArgs) Handles rbAfficherTout.CheckedChanged
        tbTopn.Enabled = Not rbAfficherTout.Checked
    End Sub

    Private Sub DSStatAVHitParadeFilter_BeforeFill(sender As Object, e As FillEventArgs) Handles DSStatAVHitParadeFilter.BeforeFill
        ' Besides dropping id 0, suppliers are limited to type 1, the same type given to the blank
        ' supplier row.
        e.Filter.Add(New FilterCondition(DSStatAVHitParadeFilter, dvFourn.TableViewName, "id<>0"))

        e.Filter.Add(New FilterCondition(DSStatAVHitParadeFilter, dvCat.TableViewName, "id<>0"))
        e.Filter.Add(New FilterCondition(DSStatAVHitParadeFilter, dvSCat.TableViewName, "id<>0"))
        e.Filter.Add(New FilterCondition(DSStatAVHitParadeFilter, dvFourn.TableViewName, "type=" & 1))

    End Sub

    Private filterOpt As StatFilterOpt

End Class
