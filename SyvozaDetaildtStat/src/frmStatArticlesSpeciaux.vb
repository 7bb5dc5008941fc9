' Lists sales of special non-stock articles (gift cards or services) per article, showing
' quantity, total and average purchase and sale prices, optionally limited to one seller.
' ShowDialog records the article type, and the overridden hooks of the base search form set up the
' grid, fill it, and build the printed headers. Three fields are shared between the methods:
' typeArt, idVendeur (-1 for all sellers) and currentDV. FillGrid picks currentDV from idVendeur,
' then fills the dataset. During that fill, the BeforeFill handler adds the seller and type
' filters to that view.
Imports System.Data.SqlClient

Imports C1.Win.C1FlexGrid
Imports C1.C1Preview
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public Class frmStatArticlesSpeciaux
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Grid column indexes, in the same order as the descriptors in myColList; lastCol equals the
    ''' column count, 7.
    ''' </summary>
    Private Enum colDef
        idArtSpe = 0
        desc
        qtt
        pam
        pat
        pvm
        pvt
        lastCol
    End Enum

    ''' <summary>
    ''' -1 means every seller. This value picks the data view, the seller filter and the seller
    ''' header line.
    ''' </summary>
    Dim idVendeur As Integer = -1
    Dim currentDV As C1.Data.C1DataView
    Dim typeArt As TypeArticleSpecial
    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc("Code", cGridColDesc.gridColType.fixedText),
        New cGridColDesc("Description", cGridColDesc.gridColType.expandText),
        New cGridColDesc("Qtt", cGridColDesc.gridColType.numeric, 2),
        New cGridColDesc("PA. Moyen", cGridColDesc.gridColType.money),
        New cGridColDesc("PA. Total", cGridColDesc.gridColType.money, 2),
        New cGridColDesc("PV. Moyen", cGridColDesc.gridColType.money),
        New cGridColDesc("PV. Total", cGridColDesc.gridColType.money, 2)}

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ColList = myColList
        fixedRows = 1
        RequiredAccess = UserAccess.Stats

    End Sub

    ' Tuned dialog
    Public Overloads Function ShowDialog(typeArt As TypeArticleSpecial) As DialogResult
        ' Must be set before the base dialog opens, because the fill filter and the report header
        ' both read it. CarteCadeau keeps the default icon.
        Me.typeArt = typeArt
        Select Case typeArt
            Case TypeArticleSpecial.CarteCadeau
            Case TypeArticleSpecial.Service
                SetIcon(My.Resources.StatVService_16)
        End Select

        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()

        ' The seller choice is offered only when exactly one shop is selected or only one shop
        ' exists.
        If (gMagSelector.SelectedElemCount = 1) Or (gMagSelector.ElemCount = 1) Then
            btVendeur.Visible = True
            lblVendeur.Visible = True
        Else
            btVendeur.Visible = False
            lblVendeur.Visible = False
        End If
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        ' Purchase price columns are hidden from users who lack the right to view them.
        fgResult.Cols(colDef.pam).Visible = Utils.CanViewPA
        fgResult.Cols(colDef.pat).Visible = Utils.CanViewPA

        AddAverageCol(colDef.pam, colDef.pat, 2)
        AddAverageCol(colDef.pvm, colDef.pvt, 2)

        fgResult.AutoSizeCols()
    End Sub

    Private Sub SelectVendeur()
        Dim lstVendeurs As New ArrayList()

        ' Store the used date for statistics
        ucDateVSel.Store()

        ' The procedure returns each seller's id in column 0 and name in column 1.
        Using cmd As New cProcExec("R_GetVendeursStatVenteArticleSpecial")
            Dim dr As SqlDataReader

            dr = cmd.ExecReader()
            While dr.Read
                lstVendeurs.Add(New ListItem(dr.GetString(1), dr.GetInt32(0)))
            End While
            dr.Close()
            dr = Nothing
        End Using

        ' With no sellers, only an error is shown and idVendeur keeps its previous value.
        If lstVendeurs.Count = 0 Then
            SyvozaMessage.Show("Aucun vendeur disponible pour ce filtre", "Statistiques", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' "TOUS" with id -1 goes first so the user can return to all sellers.
            lstVendeurs.Insert(0, New ListItem("TOUS", -1))

            Using lg As New frmList
                If lg.ShowDialog("Selection vendeur", lstVendeurs, "Value", "ID") = DialogResult.OK Then
                    idVendeur = lg.ResultValue
                    If idVendeur = -1 Then
                        lblVendeur.Text = "Tous vendeurs"
                    Else
                        lblVendeur.Text = lg.Result
                    End If
                    ' Runs only when the user confirms a seller; a cancelled list leaves
                    ' idVendeur, the label and the buttons unchanged.
                    EnableActionButtons(False)
                End If
            End Using
        End If

        lstVendeurs.Clear()
        lstVendeurs = Nothing

    End Sub

    Protected Overrides Function FillGrid() As Integer
        Dim myDr As C1.Data.C1DataRow
        Dim i As Integer
        Dim gr As C1.Win.C1FlexGrid.Row
        Dim pa As Decimal

        ' Store the used date for statistics
        ucDateVSel.Store()

        ' Each seller setting has its own data view; this choice also decides which table
        ' BeforeFill filters.
        If idVendeur = -1 Then
            currentDV = dvRechStatVArticleSpecial
        Else
            currentDV = dvRechStatVVendeurArticleSpecial
        End If

        ' Setup the progress bar to reflect the filling process. Also minimize db connection time.
        BeginDatabaseSearch()

        Dim tableList() As String = {currentDV.TableViewName}
        ' Clearing first removes rows from an earlier search. Fill then raises BeforeFill, which
        ' adds the filters.
        DSRechStatArticleSpecial.Clear()
        DSRechStatArticleSpecial.Fill(tableList)

        ' Cover db connection time
        EndDatabaseSearch()

        For i = 0 To currentDV.Count - 1
            ' The progress value is the fraction of rows done, for example row 5 of 20 gives 0.25.
            StepProgressBar(i / currentDV.Count)
            myDr = currentDV(i)
            gr = fgResult.Rows.Add
            ' pa holds the quantity, which is the divisor for both averages. For example, PAchat
            ' 30 and qtt 4 give an average purchase price of 7.5.
            pa = myDr.Item("qtt")
            gr.Item(colDef.idArtSpe) = myDr.Item("idArtSpe")
            gr.Item(colDef.qtt) = pa
            gr.Item(colDef.desc) = myDr.Item("libelle")
            gr.Item(colDef.pat) = myDr.Item("PAchat")
            gr.Item(colDef.pvt) = myDr.Item("PVente")
            gr.Item(colDef.pam) = CV.CMoney(CDbl(myDr.Item("PAchat")) / pa)
            gr.Item(colDef.pvm) = CV.CMoney(CDbl(myDr.Item("PVente")) / pa)
        Next

        Return currentDV.Count
    End Function
    Protected Overrides Sub PrepareHeaders()

        ' Header row 0 holds the date range. Row 1 gets a seller line only when a single seller is
        ' selected.
        headerTable = cp.PrepareHeaderTable
        headerTable.Cells(0, 0).Text = "Plage de date: " & ucDateVSel.StartDateStr & " au " & ucDateVSel.EndDateStr
        If idVendeur <> -1 Then
            headerTable.Cells(1, 0).Text = "Vendeur: " & lblVendeur.Text
        End If

        ' The shop selection title is appended below the rows already in the header table.
        cp.AddTableText(headerTable, headerTable.Rows.Count, 0, gMagSelector.Title, CGridPrinter.PrintStyleEnum.TSHHMagasin, True)

    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Dim txtRep As String

        Select Case typeArt
            Case TypeArticleSpecial.CarteCadeau
                txtRep = "Edition des statistiques vente d'articles hors stocks (cartes cadeau)"
            Case TypeArticleSpecial.Service
                txtRep = "Edition des statistiques vente d'articles hors stocks (services)"
            ' Any type other than the two handled ones throws, so no report is produced without a
            ' title.
            Case Else
                Throw New cTools.SyvozaException("Type d'article non supporté: " & typeArt)
        End Select

        Return txtRep

    End Function

    Private Sub DSRechStatArticleSpecial_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSRechStatArticleSpecial.BeforeFill
        Dim filt As String

        ' Ajout du filtre sur vendeur si demande
        If idVendeur <> -1 Then
            ' The seller filter is added only for a specific seller; -1 leaves all sellers in.
            filt = "idVendeur = " & idVendeur
            e.Filter.Add(New C1.Data.FilterCondition(DSRechStatArticleSpecial, currentDV.TableViewName, filt))
        End If

        ' Ajout du filtre sur type d'article spécial
        filt = "type = " & typeArt
        e.Filter.Add(New C1.Data.FilterCondition(DSRechStatArticleSpecial, currentDV.TableViewName, filt))
    End Sub

    Private Sub btVendeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVendeur.Click
        SelectVendeur()
    End Sub

End Class
