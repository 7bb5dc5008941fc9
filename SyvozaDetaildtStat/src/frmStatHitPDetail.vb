' Shows, for each selected store, a model's (and optionally one colour's) purchase or sales
' quantity next to its stock and, for sales, its quantity still to deliver. Callers store the
' filters with InitData, fill the header labels with InitLbl, then call ShowDialog with a GC
' filter mode. ShowDialog sets the title, icon and label visibility, then FillGrid builds the grid
' before the form opens. FillGrid runs up to three stored procedures once per store, changing only
' the idMag parameter between calls.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect

Public Class frmStatHitPDetail

    ''' <summary>
    ''' These filters feed the stored procedures; an idCoul of 0 also makes InitLbl hide the colour
    ''' labels.
    ''' </summary>
    Private idMod, idCoul As Integer
    Private dateDebut, dateFin As String
    ''' <summary>
    ''' rechLivr and the two dates reach only the to-deliver procedure, which runs only in sales
    ''' mode.
    ''' </summary>
    Private rechLivr As Boolean
    Private typeStat As TypeStatEnum

    ''' <summary>
    ''' Each read turns off selection highlighting before returning the grid, so no cell is shown
    ''' highlighted.
    ''' </summary>
    Public ReadOnly Property GetGrid() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            fgStat.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            Return fgStat
        End Get
    End Property


    Public Sub InitData(ByVal idMod As Integer, ByVal idCoul As Integer, ByVal dateDebut As String, _
        ByVal dateFin As String, ByVal rechLivr As Boolean, ByVal typeStat As TypeStatEnum)

        Me.idCoul = idCoul
        Me.idMod = idMod
        Me.dateDebut = dateDebut
        Me.dateFin = dateFin
        Me.rechLivr = rechLivr
        Me.typeStat = typeStat
    End Sub

    Public Sub InitData(ByVal idMod As Integer, ByVal idCoul As Integer, ByVal typeStat As TypeStatEnum)

        Me.idCoul = idCoul
        Me.idMod = idMod
        dateDebut = dateDebut
        dateFin = dateFin
        rechLivr = rechLivr
        Me.typeStat = typeStat
    End Sub

    ''' <summary>
    ''' Call after InitData, because the colour labels are hidden or filled based on the stored
    ''' idCoul.
    ''' </summary>
    Public Sub InitLbl(ByVal order As Integer, ByVal fourn As String, ByVal cat As String, _
        ByVal scat As String, ByVal model As String, ByVal couleur As String)

        lblClass.Text = order.ToString
        lblFourn.Text = fourn
        lblCateg.Text = cat
        lblSCat.Text = scat
        lblMod.Text = model

        If idCoul = 0 Then
            lblCoul.Visible = False
            lblTCoul.Visible = False
        Else
            lblCoul.Text = couleur
        End If

    End Sub

    Public Overloads Function ShowDialog(ByVal GCMode As GCFilterMode) As System.Windows.Forms.DialogResult
        ' Any type other than Achat gets the sales title and icon.
        If typeStat = TypeStatEnum.Achat Then
            Me.Text = "Comparatif statistiques achat"
            SetIcon(My.Resources.StatAHitP_16)
        Else
            Me.Text = "Comparatif statistiques vente"
            SetIcon(My.Resources.StatVHitP_16)
        End If

        ' Users with the FournisseurReadOnly right do not see the supplier labels.
        If gAdminOptMgr.HasRight(PosteAccess.FournisseurReadOnly) Then
            lblFourn.Visible = False
            lblTFourn.Visible = False
        End If

        FillGrid(GCMode)

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Row 0 holds store initials and column 0 holds row labels; for example, 3 stores in sales
    ''' mode give 4 rows by 4 columns.
    ''' </summary>
    Public Sub FillGrid(ByVal GCMode As GCFilterMode)
        Dim i, idMag As Integer
        Dim dv As C1.Data.C1DataView
        Dim ps, ps2, ps3 As cProcExec
        ' Sélection des magasins que l'utilisateur sera
        dv = gMagSelector.SelectedElemList

        fgStat.BeginUpdate()

        If typeStat = TypeStatEnum.Vente Then
            fgStat.Rows.Count = 4
            fgStat(3, 0) = "A livrer"
        Else
            fgStat.Rows.Count = 3
        End If

        fgStat.Cols.Count = dv.Count + 1

        If typeStat = TypeStatEnum.Achat Then
            ps = New cProcExec("GetStatAMod")
            fgStat(1, 0) = "Achats"
        Else
            ps = New cProcExec("GetStatVMod")
            fgStat(1, 0) = "Ventes"
        End If
        ps2 = New cProcExec("GetStockMod")
        fgStat(2, 0) = "Stocks"


        ' ps3 is created in both modes so the Finally block can always dispose it, but it gets
        ' parameters and runs only for sales.
        ps3 = New cProcExec("GetStockComModele")

        ps.AddParam("idMod", idMod)
        ps.AddParam("idCoul", idCoul)
        ' idMag 0 is set here and replaced with each store's id inside the loop.
        ps.AddParam("idMag", 0)
        ps.AddParam("excludeGC", GCMode)
        ps.AddParam("qtt", Decimal.Zero, ParameterDirection.Output)

        ps2.AddParam("idMod", idMod)
        ps2.AddParam("idCoul", idCoul)
        ps2.AddParam("idMag", 0)
        ps2.AddParam("qtt", Decimal.Zero, ParameterDirection.Output)

        ' comcom
        If typeStat = TypeStatEnum.Vente Then
            ps3.AddParam("idMod", idMod)
            ps3.AddParam("idCoul", idCoul)
            ps3.AddParam("idMag", 0)
            ps3.AddParam("dateDebut", dateDebut)
            ps3.AddParam("dateFin", dateFin)
            ps3.AddParam("datelivcom", rechLivr)

            ps3.AddParam("qtt", Decimal.Zero, ParameterDirection.Output)
        End If


        ' The Finally block disposes the procedures and ends the grid update even if an Exec call
        ' throws.
        Try
        For i = 1 To dv.Count
            ' Grid column i maps to view row i - 1, because column 0 holds the row labels.
            idMag = dv(i - 1)("id")
            fgStat(0, i) = dv(i - 1)("initiales")

            ps.ChangeParamValue("idMag", idMag)
            ps.Exec()
            fgStat(1, i) = gGlobalOptions.QttValue(ps.DecParamValue("qtt"))

            ps2.ChangeParamValue("idMag", idMag)
            ps2.Exec()
            fgStat(2, i) = gGlobalOptions.QttValue(ps2.DecParamValue("qtt"))

            If typeStat = TypeStatEnum.Vente Then
                ps3.ChangeParamValue("idMag", idMag)
                ps3.Exec()
                fgStat(3, i) = gGlobalOptions.QttValue(ps3.DecParamValue("qtt"))

            End If

        Next
        Finally
        ps2.Dispose()
        ps.Dispose()
        ps3.Dispose()

        fgStat.EndUpdate()
        End Try
        ' Columns are sized only after EndUpdate, once every store's values are in place.
        fgStat.AutoSizeCols()
    End Sub

End Class
