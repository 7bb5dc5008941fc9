' Shows one salesperson's revenue (CA) broken down by day, week or month in a grid, with a totals
' row and a printable layout. ShowDialog stores the salesperson id, period type and real-sales
' flag before opening the form, and the overrides below all read those fields. FillGrid picks a
' database view for the period type, loads only that salesperson's rows and copies them into the
' grid. ComputeTotal then derives each row's share of total CA and the total discount coefficient.
' Opening a week or month row stores that period's date range and opens a nested daily form.
Imports C1.Data
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Sizer
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slBaseGrid
Imports System.Globalization

Public Class frmSyntCAVendeurDetail
  Inherits frmBaseGrid


  ''' <summary>
  ''' Descriptor order must match colDef, because the grid is indexed by enum values. Both have
  ''' twenty entries, so colDef.lastCol equals the column count. The repeated captions pair each
  ''' figure for all sales with its real-sales counterpart.
  ''' </summary>
  Private myColList As New List(Of cGridColDesc)(New cGridColDesc() {
                                            New cGridColDesc("Période", cGridColDesc.gridColType.TypeDate), _
                                            New cGridColDesc("C.A.", cGridColDesc.gridColType.TypeDecimal2, 2), _
                                            New cGridColDesc("C.A.", cGridColDesc.gridColType.TypeDecimal2, 3), _
                                            New cGridColDesc("% C.A. Tot", cGridColDesc.gridColType.TypeDecimal3), _
                                            New cGridColDesc("Nbr pièces", cGridColDesc.gridColType.TypeInteger, 2), _
                                            New cGridColDesc("Nbr pièces", cGridColDesc.gridColType.TypeInteger, 3), _
                                            New cGridColDesc("Nbr ventes", cGridColDesc.gridColType.TypeString, 2), _
                                            New cGridColDesc("Nbr ventes", cGridColDesc.gridColType.TypeString, 3), _
                                            New cGridColDesc("Jour moyen", cGridColDesc.gridColType.TypeDecimal2), _
                                            New cGridColDesc("Jour moyen", cGridColDesc.gridColType.TypeDecimal2, 1), _
                                            New cGridColDesc("Panier moyen", cGridColDesc.gridColType.TypeDecimal2), _
                                            New cGridColDesc("Panier moyen", cGridColDesc.gridColType.TypeDecimal2, 1), _
                                            New cGridColDesc("pce/vte", cGridColDesc.gridColType.TypeDecimal4), _
                                            New cGridColDesc("pce/vte réel", cGridColDesc.gridColType.TypeDecimal4, 1), _
                                            New cGridColDesc("Nbr jours", cGridColDesc.gridColType.TypeString, 3), _
                                            New cGridColDesc("Remise", cGridColDesc.gridColType.TypeDecimal2, 2), _
                                            New cGridColDesc("Coef Remise", cGridColDesc.gridColType.TypeDecimal3), _
                                            New cGridColDesc("dateCA", cGridColDesc.gridColType.TypeString, 1), _
                                            New cGridColDesc("periodeCA", cGridColDesc.gridColType.TypeString, 1), _
                                            New cGridColDesc("idVendeur", cGridColDesc.gridColType.TypeString, 1) _
                                          })

  ''' <summary>
  ''' Each member is a column index into fgResult. The last three columns hold raw values that
  ''' ZoomGrid reads back.
  ''' </summary>
  Public Enum colDef
    periode
    CA
    CAReel
    pourcCA
    nbrPieces
    nbrPiecesReel
    nbrVentes
    nbrVentesReel
    jourMoyen
    jourMoyenReel
    panierMoyen
    panierMoyenReel
    nbrPparV
    nbrPparVReel
    nbJour
    remise
    coefRemise
    dateCA
    periodeCA
    idVendeur
    lastCol
  End Enum

  ''' <summary>
  ''' These three fields are set by ShowDialog and read by every override, so they must be set
  ''' before the base dialog opens.
  ''' </summary>
  Private idVendeur As Integer
  Private typePeriode As TypePeriodeEnum
  ''' <summary>
  ''' When True, the real-sales columns are shown and the CA share is computed on CAReel instead of
  ''' CA.
  ''' </summary>
  Private venteReelles As Boolean

  '#From-------------------------------------------------------------------------
  '#
  '#   Initialisation du formulaire
  '#
  Public Sub New()

    ' Cet appel est requis par Windows Form Designer.
    Me.InitializeComponent()

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    Me.szDialog.AutoSizeMode = AutoSizeEnum.Grid
    Me.ColList = myColList
    ' colonnes de moyenne
    Me.AddAverageCol(colDef.nbrPparV, colDef.nbrPieces, colDef.nbrVentes)
    ' Each call names an average column followed by the two columns it is derived from. The real
    ' variants draw on the real-sales columns, while both day averages share nbJour.
    Me.AddAverageCol(colDef.nbrPparVReel, colDef.nbrPiecesReel, colDef.nbrVentesReel)
    Me.AddAverageCol(colDef.jourMoyen, colDef.CA, colDef.nbJour)
    Me.AddAverageCol(colDef.jourMoyenReel, colDef.CAReel, colDef.nbJour)
    Me.AddAverageCol(colDef.panierMoyen, colDef.CA, colDef.nbrVentes)
    Me.AddAverageCol(colDef.panierMoyenReel, colDef.CAReel, colDef.nbrVentesReel)
    Me.fgAllowEdit = False
    Me.fgAllowGrouping = False
    Me.AutoSearch = True
    Me.fixedRows = 1
  End Sub


  '#From-------------------------------------------------------------------------
  '#
  '#   Affichage de la fiche
  '#
  Public Overloads Function ShowDialog(ByVal idVendeur As Integer, ByVal typePeriode As TypePeriodeEnum, ByVal vendeur As String, ByVal plageDate As String, ByVal isReal As Boolean) As DialogResult
    ' The fields are assigned before MyBase.ShowDialog, so the load-time overrides already see the
    ' requested salesperson and period.
    Me.SetIcon(My.Resources.SynthV_16)
    Me.idVendeur = idVendeur
    Me.typePeriode = typePeriode
    Me.lblNomVendeur.Text = vendeur
    Me.lblShowPeriode.Text = plageDate
    Me.venteReelles = isReal
    Me.lblMag.Text = gMagSelector.Title
    Me.tTip.SetToolTip(Me.lblMag, Me.lblMag.Text)
    Return MyBase.ShowDialog()
  End Function

  '#From-------------------------------------------------------------------------
  '#
  '#   Initialisation après l'appel de Load
  '#
  Protected Overrides Sub PostInitializeDialog()

    ' Sets the title and the period column's type to match what FillGrid writes. Day and month
    ' rows hold Date values with a display format. Week rows hold preformatted text. Any other
    ' period type aborts with an exception.
    Select Case Me.typePeriode
      Case TypePeriodeEnum.JOUR
        Me.Text = "Détail du CA journalier"
        Me.fgResult.Cols(colDef.periode).DataType = GetType(Date)
        Me.fgResult.Cols(colDef.periode).Format = "ddd dd/MM/yyyy"
      Case TypePeriodeEnum.SEMAINE
        Me.Text = "Détail du CA hebdomadaire"
        Me.fgResult.Cols(colDef.periode).DataType = GetType(String)
      Case TypePeriodeEnum.MOIS
        Me.Text = "Détail du CA mensuel"
        Me.fgResult.Cols(colDef.periode).DataType = GetType(Date)
        Me.fgResult.Cols(colDef.periode).Format = "MMMM yyyy"
      Case Else
        Throw New cTools.SyvozaException("type de période non supporté: " & Me.typePeriode)
    End Select
  End Sub
  
  ''' <summary>
  ''' Switches between the all-sales and real-sales column sets. CA, CAReel and both day averages
  ''' are not touched here and stay visible in both modes.
  ''' </summary>
  Private Sub MajGridTypeVente()
    With Me.fgResult
      .Cols(colDef.nbrPieces).Visible = Not Me.venteReelles
      .Cols(colDef.nbrVentes).Visible = Not Me.venteReelles
      .Cols(colDef.panierMoyen).Visible = Not Me.venteReelles
      .Cols(colDef.nbrPparV).Visible = Not Me.venteReelles
      .Cols(colDef.nbrPiecesReel).Visible = Me.venteReelles
      .Cols(colDef.nbrVentesReel).Visible = Me.venteReelles
      .Cols(colDef.panierMoyenReel).Visible = Me.venteReelles
      .Cols(colDef.nbrPparVReel).Visible = Me.venteReelles
      .AutoSizeCols()
    End With
  End Sub

  ''' <summary>
  ''' Returns the number of loaded rows, and 0 when the view has none for this salesperson.
  ''' </summary>
  Protected Overrides Function FillGrid() As Integer
    Dim filter As New FilterConditions()
    Dim wRow As C1.Data.C1DataRow
    Dim ii As Integer
    Dim fgRow As C1.Win.C1FlexGrid.Row
    Dim TableViewNames() As String

    Me.BeginDatabaseSearch()
   
    Me.MajGridTypeVente()
    ' Each period type has its own view and sort order. Week and month also sort on the period
    ' number within the date field.
    Select Case Me.typePeriode
      Case TypePeriodeEnum.JOUR
        Me.dvStatDetailCAVendeur.TableViewName = "StatDetailCAVendeurJour"
        Me.dvStatDetailCAVendeur.Sort = "date"
      Case TypePeriodeEnum.SEMAINE
        Me.dvStatDetailCAVendeur.TableViewName = "StatDetailCAVendeurSemaine"
        Me.dvStatDetailCAVendeur.Sort = "date,semaine"
      Case TypePeriodeEnum.MOIS
        Me.dvStatDetailCAVendeur.TableViewName = "StatDetailCAVendeurMois"
        Me.dvStatDetailCAVendeur.Sort = "date,mois"
    End Select
    TableViewNames = New String() {Me.dvStatDetailCAVendeur.TableViewName}
    ' The only filter is the salesperson id, so every period row the view holds for that id is
    ' loaded.
    filter.Add(New FilterCondition(Me.DSDetailCAVendeur, Me.dvStatDetailCAVendeur.TableViewName, "idVendeur=" & Me.idVendeur))
    ' Clearing first keeps rows from a previous fill from mixing with the new ones.
    Me.DSDetailCAVendeur.Clear()
    Me.DSDetailCAVendeur.Fill(filter, TableViewNames)
    ' EndDatabaseSearch is called on both exits so the search state begun above is always closed.
    If Me.dvStatDetailCAVendeur.Count = 0 Then
      Me.EndDatabaseSearch()
      Return 0
    End If
    Me.EndDatabaseSearch()

    ' Mettre à jour le grid
    For ii = 0 To Me.dvStatDetailCAVendeur.Count - 1
      wRow = Me.dvStatDetailCAVendeur.Item(ii)
      fgRow = Me.fgResult.Rows.Add
      Select Case Me.typePeriode
        Case TypePeriodeEnum.JOUR
          ' periodeCA keeps the raw day, week or month number. The periode column gets the display
          ' value.
          fgRow(colDef.periodeCA) = wRow("jour")
          fgRow(colDef.periode) = CType(wRow("date"), Date)
        Case TypePeriodeEnum.SEMAINE
          fgRow(colDef.periodeCA) = wRow("semaine")
          ' Produces text such as "Semaine 12 " followed by the date field, which is why
          ' PostInitializeDialog types this column as String.
          fgRow(colDef.periode) = "Semaine " & CStr(wRow("semaine")) & " " & CStr(wRow("date"))
        Case TypePeriodeEnum.MOIS
          fgRow(colDef.periodeCA) = wRow("mois")
          ' The month case treats the date field as the year and builds the first day of that
          ' month.
          fgRow(colDef.periode) = New Date(CInt(wRow("date")), CInt(wRow("mois")), 1)
      End Select
      fgRow(colDef.idVendeur) = wRow("idVendeur")
      fgRow(colDef.CA) = wRow("CA")
      fgRow(colDef.CAReel) = wRow("totVenteReel")
      fgRow(colDef.remise) = wRow("remise")
      ' The discount coefficient is remise / (remise + CA). For example, remise 20 and CA 80 give
      ' 0.2. If both are zero, the Double division gives NaN instead of raising an error.
      fgRow(colDef.coefRemise) = CType(wRow("remise"), Double) / (CType(wRow("remise"), Double) + CType(wRow("CA"), Double))

      fgRow(colDef.nbrVentes) = wRow("nbrVente")
      fgRow(colDef.nbrVentesReel) = wRow("nbreVenteReel")
      fgRow(colDef.nbrPieces) = wRow("nbrArticle")
      fgRow(colDef.nbrPiecesReel) = wRow("nbreArticleReel")
      fgRow(colDef.nbrPparV) = wRow("nbrPparV")
      fgRow(colDef.nbrPparVReel) = wRow("nbrPparVReel")

      fgRow(colDef.jourMoyen) = wRow("jourMoyen")
      fgRow(colDef.jourMoyenReel) = wRow("jourMoyenReel")
      fgRow(colDef.panierMoyen) = wRow("panierMoyen")
      fgRow(colDef.panierMoyenReel) = wRow("panierMoyenReel")
      fgRow(colDef.nbJour) = wRow("nbJour")
      ' dateCA keeps the raw date field. ModifPeriode reads it as the year, together with
      ' periodeCA.
      fgRow(colDef.dateCA) = wRow("date")

    Next


    Return Me.dvStatDetailCAVendeur.Count
  End Function

  '#-----------------------------------------------------------------------------------
  '#
  '#   Calcul des totaux
  '#
  '#
  Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
    ' Runs the base totals first so the total row exists, then fills pourcCA for each data row.
    ' Finally it recomputes the total row's discount coefficient with the same formula as each
    ' row, using the summed remise and CA.
    Dim iRow As Integer
    '#  Initialisation du pourcentage de CA
    MyBase.ComputeTotal(clearGrid)
    ' A row's share is its CA divided by the total row's CA, for example 250 / 1000 = 0.25. CAReel
    ' is used instead when real sales are shown.
    For iRow = Me.firstDataRow To Me.lastDataRow
      If Me.venteReelles Then
        Me.fgResult(iRow, colDef.pourcCA) = CDbl(Me.fgResult(iRow, colDef.CAReel)) / CDbl(Me.fgResult(Me.TotalRow, colDef.CAReel))
      Else
        Me.fgResult(iRow, colDef.pourcCA) = CDbl(Me.fgResult(iRow, colDef.CA)) / CDbl(Me.fgResult(Me.TotalRow, colDef.CA))
      End If
    Next
    '#  initialisation du coefficient de remise
    Me.fgResult(Me.TotalRow, colDef.coefRemise) = _
         CType(Me.fgResult(Me.TotalRow, colDef.remise), Double) / ( _
           CType(Me.fgResult(Me.TotalRow, colDef.remise), Double) + _
           CType(Me.fgResult(Me.TotalRow, colDef.CA), Double))


  End Sub

  Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
    ' Only weekly and monthly rows can be opened further, since a day has no finer level.
    If Me.typePeriode <> TypePeriodeEnum.JOUR Then
      ' Modifier la période d'origine
      Me.ModifPeriode(gridRow)
      ' Afficher les nouveaux détails

      Using frm As New frmSyntCAVendeurDetail()
        ' ModifPeriode has already stored the chosen period's range when the daily form opens. The
        ' form reuses this form's salesperson, labels and real-sales flag.
        frm.ShowDialog(Me.idVendeur, TypePeriodeEnum.JOUR, Me.lblNomVendeur.Text, Me.lblShowPeriode.Text, Me.venteReelles)
      End Using
    End If
  End Sub

  '========================================================================================
  ' Accès et modification des options
  '========================================================================================
  Private Sub ModifPeriode(ByVal gridRow As C1.Win.C1FlexGrid.Row)
    ' Builds the start and end dates of the clicked period, stores them through a temporary
    ' ucDateRange, then disposes it. A week covers its Monday plus six days. A month runs from its
    ' first to its last day.
    Dim dt As New DateTime()
    Dim ucDtRange As New ucDateRange()
    Select Case Me.typePeriode
      Case TypePeriodeEnum.SEMAINE
        dt = FirstDateOfWeek(CType(gridRow(colDef.dateCA), Integer), CType(gridRow(colDef.periodeCA), Integer))
        ucDtRange.StartDate(dt)
        ucDtRange.EndDate(dt.AddDays(6))
      Case TypePeriodeEnum.MOIS
        dt = New DateTime(CType(gridRow(colDef.dateCA), Integer), CType(gridRow(colDef.periodeCA), Integer), 1)
        ucDtRange.StartDate(dt)
        ucDtRange.EndDate(cTools.LastDayOfMonth(dt))
      Case Else
        Throw New cTools.SyvozaException("type de période non supporté pour le zoom: " & Me.typePeriode)
    End Select
    ucDtRange.Store()
    ucDtRange.Dispose()
  End Sub

  ''' <summary>
  ''' Returns the Monday of the given week under the first-four-day-week rule. It first finds the
  ''' Thursday of the week containing January 1, then steps forward whole weeks and back three days.
  ''' </summary>
  Private Function FirstDateOfWeek(ByVal year As Integer, ByVal weekNum As Integer) As DateTime
    Dim DateTimeFormats As DateTimeFormatInfo = DateTimeFormatInfo.CurrentInfo
    Dim firstOfYear As New DateTime(year, 1, 1)
    ' DayOfWeek counts Sunday as 0, so d ranges from 4 down to -2. For a Friday or Saturday start,
    ' firstThursday falls in the previous year.
    Dim d As Integer = 4 - CInt(firstOfYear.DayOfWeek)
    Dim firstThursday As DateTime = firstOfYear.AddDays(d)
    Dim num As Integer = DateTimeFormats.Calendar.GetWeekOfYear(firstThursday, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)

    ' If the Thursday belongs to week 1, it is already in the target year's first week, so one
    ' fewer week is added. For example, if January 1 is a Monday, firstThursday is the fourth day,
    ' num is 1, weekNum 1 becomes 0, and the result is the fourth day minus 3, which is January 1.
    If num <= 1 Then
      weekNum = weekNum - 1
    End If
    Return firstThursday.AddDays((weekNum * 7)).AddDays(-3)
  End Function

  '#-----------------------------------------------------------------------------------
  '#
  '#  Préparation de l'impression
  '#
  Protected Overrides Sub PrepareHeaders()
    ' The printed header repeats the store, salesperson and period shown on the form.
    Me.cp.AddText(Me.lblMag.Text, False)
    Me.cp.AddText("Vendeur: " & Me.lblNomVendeur.Text, False)
    Me.cp.AddText("Période: du " & Me.lblShowPeriode.Text)
  End Sub

  '#From-------------------------------------------------------------------------
  '#
  '#  Prépare l'impression du bas de page
  '#
  Protected Overrides Sub PostPrintGrid()
    Me.cp.NewLine()
    ' The footer states which sales the pieces-per-sale and basket averages are based on, matching
    ' the column set MajGridTypeVente displays.
    If Me.venteReelles Then
      Me.cp.AddText("ATTENTION ! LE NBR PCE/VTE ET LE PANIER MOYEN SONT CALCULES SUR LES VENTES REELLES (A L'EXCLUSION DES ECHANGES,ACOMPTES,..)")
    Else
      Me.cp.AddText("ATTENTION ! LE NBR PCE/VTE ET LE PANIER MOYEN SONT CALCULES SUR TOUTES LES VENTES (Y COMPRIS LES ECHANGES,ACOMPTES,..)")
    End If
  End Sub


End Class
