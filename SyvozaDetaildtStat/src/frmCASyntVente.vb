' Shows a sales synthesis grid with one row per store, day, month or year, filled from one of four
' data views chosen by currentGroupMode. Each ShowDialog overload sets the grouping and the
' period. FillGrid picks the view, widens the period where needed, fills the dataset, lays out
' rows and copies or derives each value. ComputeTotal then fixes the ratios in the total row that
' a plain sum would get wrong. ChangeVisualisation sets which columns are shown from the
' checkboxes and the grouping. ZoomGrid opens another instance of this form on a narrower
' grouping, or edits the passage count of a day row; fields such as savedList and lastColCC carry
' state between these calls.
Imports Syvoza.slCommun
Imports Syvoza.slTools

Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slBaseGrid

Partial Public Class frmCASyntVente
	Inherits frmBaseRech

	''' <summary>
	''' Each value is the grid column index it addresses, so the order must match myColList entry
	''' for entry. The header ranges in PrepareGrid and the zero-fill ranges in FillGrid (pxVente to
	''' depense) depend on this order. lastCol is the first index past the fixed columns, where
	''' GetCol appends its columns.
	''' </summary>
	Enum colDef
		idMag = 0
		nomMag
		dateStat
		pxVente
		pxVenteHT
		tva
		tva1
		tva2
		tva3
		tva4
		tva5
		caGroupe
		jMoy
		pxAchat
		txMarge
		margeNette
		pourcMargeNette
		nbPiece
		nbVente
		panMoy
		nbPcVte
		passages
		realisation
		totVenteReel
		nbPieceReel
		nbVenteReel
		panMoyReel
		nbPcVteReel
		remise
		coefReduc
		nbJours
		lastDate
		especes
		cheque
		carte
		depense
		remiseBqEsp
		lastCol
	End Enum

	''' <summary>
	''' The values are the IDs of the combo ListItems. cbGroupBy_SelectedIndexChanged reads them
	''' back with CInt, and ComputeTotal tests the combo value 0 for store grouping.
	''' </summary>
	Public Enum GroupByEnum
		magasin = 0
		jour
		mois
		annee
	End Enum

#Region " Windows Form Designer generated code "

	''' <summary>
	''' There are 37 descriptors, one per colDef member before lastCol, in the same order. Repeated
	''' captions such as "Pièces" are told apart by the group caption that PrepareGrid writes in row
	''' 0. GetCol appends further descriptors to this list.
	''' </summary>
	Private myColList As New List(Of cGridColDesc) From {
	 New cGridColDesc("idMag", cGridColDesc.gridColType.typeInt, 1),
	 New cGridColDesc("Magasin", cGridColDesc.gridColType.typeText),
	 New cGridColDesc("date", cGridColDesc.gridColType.typeDate, 1),
	 New cGridColDesc("T.T.C.", cGridColDesc.gridColType.typeCurrency, 2),
	 New cGridColDesc("H.T.", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("T.V.A.", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("T.V.A. 1", cGridColDesc.gridColType.typeDbl, 3),
	 New cGridColDesc("T.V.A. 2", cGridColDesc.gridColType.typeDbl, 3),
	 New cGridColDesc("T.V.A. 3", cGridColDesc.gridColType.typeDbl, 3),
	 New cGridColDesc("T.V.A. 4", cGridColDesc.gridColType.typeDbl, 3),
	 New cGridColDesc("T.V.A. 5", cGridColDesc.gridColType.typeDbl, 3),
	 New cGridColDesc("% magasins", cGridColDesc.gridColType.typePercent, 2),
	 New cGridColDesc("Jour moy.", cGridColDesc.gridColType.typeCurrency),
	 New cGridColDesc("Total", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("Tx. Mq.", cGridColDesc.gridColType.typeRatio, 1),
	 New cGridColDesc("Marge", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("% Marge", cGridColDesc.gridColType.typePercent, 1),
	 New cGridColDesc("Pièces", cGridColDesc.gridColType.typeQuantity, 2),
	 New cGridColDesc("Ventes", cGridColDesc.gridColType.typeInt, 2),
	 New cGridColDesc("Pan. moy.", cGridColDesc.gridColType.typeCurrency),
	 New cGridColDesc("Pce/Vte", cGridColDesc.gridColType.typeRatio),
	 New cGridColDesc("Passages", cGridColDesc.gridColType.typeInt, 2),
	 New cGridColDesc("Réalisation", cGridColDesc.gridColType.typePercent),
	 New cGridColDesc("Tot reel", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("Pièces", cGridColDesc.gridColType.typeQuantity, 3),
	 New cGridColDesc("Ventes", cGridColDesc.gridColType.typeInt, 3),
	 New cGridColDesc("Pan. moy.", cGridColDesc.gridColType.typeCurrency, 1),
	 New cGridColDesc("Pce/Vte", cGridColDesc.gridColType.typeRatio, 1),
	 New cGridColDesc("Montant", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("Coef.", cGridColDesc.gridColType.typeRatio, 1),
	 New cGridColDesc("Nb. Jours", cGridColDesc.gridColType.typeInt, 2),
	 New cGridColDesc("Derniere vte.", cGridColDesc.gridColType.typeDate),
	 New cGridColDesc("Espèces", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("Chèque", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("C. crédit", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("Dépenses", cGridColDesc.gridColType.typeCurrency, 3),
	 New cGridColDesc("Rem. Bq. Esp.", cGridColDesc.gridColType.typeCurrency, 3)}

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' The rest of the constructor hands the column list to the base form and sets up the grid
		' before any search runs.
		Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

		' Add any initialization after the InitializeComponent() call

		ColList = myColList

		' These pairs are the same numerator and denominator that FillGrid uses for each row, for
		' example jMoy = pxVente / nbJours and pourcMargeNette = margeNette / pxVenteHT.
		Me.AddAverageCol(colDef.jMoy, colDef.pxVente, colDef.nbJours)
		Me.AddAverageCol(colDef.txMarge, colDef.pxVente, colDef.pxAchat)
		Me.AddAverageCol(colDef.pourcMargeNette, colDef.margeNette, colDef.pxVenteHT)
		Me.AddAverageCol(colDef.panMoy, colDef.pxVente, colDef.nbVente)
		Me.AddAverageCol(colDef.panMoyReel, colDef.totVenteReel, colDef.nbVenteReel)
		Me.AddAverageCol(colDef.nbPcVte, colDef.nbPiece, colDef.nbVente)
		Me.AddAverageCol(colDef.nbPcVteReel, colDef.nbPieceReel, colDef.nbVenteReel)

		Me.fgAllowEdit = False
		Me.fgAllowGrouping = False
		' Row 0 holds the merged group captions set in PrepareGrid, and row 1 holds the column
		' captions; GetCol writes its captions into row 1. The three frozen columns are idMag,
		' nomMag and dateStat.
		Me.fixedRows = 2
		Me.frozenCols = 3

		Me.RequiredAccess = UserAccess.Synthese
	End Sub

	''' <summary>
	''' HandlePeriodeChange picks one of these three lists by period type. A free period offers all
	''' four groupings, a year offers groupings down to month, and a week offers only store or day.
	''' </summary>
	Private ReadOnly listGroupPeriod() As ListItem = {
	  New ListItem("Magasins", GroupByEnum.magasin),
	  New ListItem("Jours", GroupByEnum.jour),
	  New ListItem("Mois", GroupByEnum.mois),
	  New ListItem("Années", GroupByEnum.annee)}
	Private ReadOnly listGroupMonth() As ListItem = {
	  New ListItem("Magasins", GroupByEnum.magasin),
	  New ListItem("Jours", GroupByEnum.jour),
	  New ListItem("Mois", GroupByEnum.mois)}
	Private ReadOnly listGroupDay() As ListItem = {
	  New ListItem("Magasins", GroupByEnum.magasin),
	  New ListItem("Jours", GroupByEnum.jour)}

	''' <summary>
	''' Holds the view chosen by FillGrid for the current grouping; FillGrid loops over its rows.
	''' </summary>
	Private currentDV As C1.Data.C1DataView
	''' <summary>
	''' Set by the combo handler or by the ShowDialog overloads, then read by FillGrid,
	''' ChangeVisualisation, ZoomGrid and PrepareHeaders.
	''' </summary>
	Protected currentGroupMode As GroupByEnum

	''' <summary>
	''' The DataSource is set before SelectedValue so that value 0 (store grouping) exists in the
	''' list when it is selected. currentGroupMode then follows the combo through
	''' cbGroupBy_SelectedIndexChanged.
	''' </summary>
	Public Overloads Function ShowDialog() As Windows.Forms.DialogResult
		cbGroupBy.DisplayMember = "Value"
		cbGroupBy.ValueMember = "ID"
		cbGroupBy.DataSource = listGroupDay
		cbGroupBy.SelectedValue = 0

		Return MyBase.ShowDialog()
	End Function
	''' <summary>
	''' This is the drill-down from a year or month row. A year row opens a month grouping over that
	''' year, and a month row opens a day grouping over a week period at initialDate. The grouping
	''' combo and the period are locked, and AutoSearch replaces the search button.
	''' </summary>
	Public Overloads Function ShowDialog(ByVal groupMode As GroupByEnum, ByVal initialDate As Date) As Windows.Forms.DialogResult
		Me.cbGroupBy.Visible = False
		Me.lblTGroup.Visible = False
		Me.ucSelectPeriode1.Enabled = False
		If groupMode = GroupByEnum.annee Then
			currentGroupMode = GroupByEnum.mois
			Me.ucSelectPeriode1.SetPeriode(TypePeriodeEnum.Annee, initialDate, Date.MinValue)
		Else
			currentGroupMode = GroupByEnum.jour
			Me.ucSelectPeriode1.SetPeriode(TypePeriodeEnum.Semaine, initialDate, Date.MinValue)
		End If

		Me.elemSel.Visible = False
		Me.Text = Me.Text & " " & gMagSelector.SelectedElemName

		AutoSearch = True
		chkDisplayVentes.Checked = True

		Me.btSearch.Visible = False


		Return MyBase.ShowDialog()
	End Function
	''' <summary>
	''' True only when the store drill-down overload replaced the global store selection;
	''' AllowClosingForm uses it to put the saved selection back.
	''' </summary>
	Dim savedList As Boolean = False
	''' <summary>
	''' This is the drill-down from a store row over the parent's period. The grouping follows how
	''' wide the range is. Two different calendar years give year grouping even if the range is a
	''' few days long, two months of one year give month grouping, and otherwise the grouping is by
	''' day.
	''' </summary>
	Public Overloads Function ShowDialog(ByVal idMag As Integer, ByVal dateDebut As Date, ByVal dateFin As Date) As Windows.Forms.DialogResult
		Me.cbGroupBy.Visible = False
		Me.lblTGroup.Visible = False
		Me.ucSelectPeriode1.Enabled = False

		ucSelectPeriode1.SetPeriode(TypePeriodeEnum.Libre, dateDebut, dateFin)
		If dateDebut.Year <> dateFin.Year Then
			currentGroupMode = GroupByEnum.annee
		ElseIf dateDebut.Month <> dateFin.Month Then
			currentGroupMode = GroupByEnum.mois
		Else
			currentGroupMode = GroupByEnum.jour
		End If

		Me.elemSel.Visible = False

		' With more than one store selected, the selection is saved and narrowed to idMag.
		' ZoomGrid's passage update sends MonoSelection as the store.
		If gMagSelector.SelectedElemCount <> 1 Then
			gMagSelector.SaveMagSelection()
			savedList = True
			gMagSelector.InitMonoSelection()
			gMagSelector.MonoSelection = idMag
		End If
		Me.Text = Me.Text & " " & gMagSelector.SelectedElemName

		AutoSearch = True
		Me.btSearch.Visible = False


		Return MyBase.ShowDialog()
	End Function

#End Region

	Protected Overrides Sub InitializeDialog()
		MyBase.InitializeDialog()

		Me.SetIcon(My.Resources.SynthV_16)
	End Sub
	''' <summary>
	''' Row 0 allows merging, so each range below, filled with one caption, is shown as a single
	''' header cell over its columns.
	''' </summary>
	Protected Overrides Sub PrepareGrid()
		MyBase.PrepareGrid()

		With Me.fgResult
			With .Rows(0)
				.AllowMerging = True
				.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
				With .Style
					.Font = New System.Drawing.Font(.Font, Drawing.FontStyle.Bold)
				End With
			End With
			' This range spans TTC, HT, all TVA columns, caGroupe and jMoy.
			With .GetCellRange(0, colDef.pxVente, 0, colDef.jMoy)
				.Data = "C.A."
			End With
			' The blank caption keeps nbJours and lastDate merged as their own group, apart from
			' the neighbouring captions.
			With .GetCellRange(0, colDef.nbJours, 0, colDef.lastDate)
				.Data = " "
			End With
			' Without the right to view purchase prices, the purchase columns and their checkbox
			' are hidden and the box is cleared. ChangeVisualisation also tests CanViewPA, so
			' these columns stay hidden.
			If Utils.CanViewPA Then
				With .GetCellRange(0, colDef.pxAchat, 0, colDef.pourcMargeNette)
					.Data = "Achats"
				End With
			Else
				.Cols(colDef.pxAchat).Visible = False
				.Cols(colDef.txMarge).Visible = False
				.Cols(colDef.margeNette).Visible = False
				.Cols(colDef.pourcMargeNette).Visible = False
				chkDisplayAchats.Visible = False
				chkDisplayAchats.Checked = False
			End If
			With .GetCellRange(0, colDef.nbPiece, 0, colDef.nbPcVte)
				.Data = "Pièces"
			End With
			With .GetCellRange(0, colDef.passages, 0, colDef.realisation)
				.Data = "Passages"
			End With
			' The +2 stretches the caption over panMoyReel and nbPcVteReel, which follow
			' nbVenteReel.
			With .GetCellRange(0, colDef.totVenteReel, 0, colDef.nbVenteReel + 2)
				.Data = "Pièces vt. réel"
			End With
			With .GetCellRange(0, colDef.remise, 0, colDef.coefReduc)
				.Data = "Réductions"
			End With
			With .GetCellRange(0, colDef.especes, 0, colDef.depense)
				.Data = "Paiements"
			End With

			.AutoSizeCols()

		End With

	End Sub

	''' <summary>
	''' Checks the sales box here; if it was unchecked, its CheckedChanged handler runs
	''' ChangeVisualisation.
	''' </summary>
	Protected Overrides Sub PostInitializeDialog()
		Me.chkDisplayVentes.Checked = True
	End Sub

	''' <summary>
	''' Nothing happens while initializingForm is set. Column 1 (store name) and caGroupe are shown
	''' only in store grouping. Day grouping hides jMoy, nbJours and lastDate, which the other
	''' groupings tie to the sales box.
	''' </summary>
	Private Sub ChangeVisualisation()
		If Not Me.initializingForm Then
			With Me.fgResult
				.BeginUpdate()
				If Me.currentGroupMode = GroupByEnum.magasin Then
					.Cols(1).Visible = True
					.Cols(colDef.dateStat).Visible = False
					.Cols(colDef.jMoy).Visible = Me.chkDisplayVentes.Checked
					.Cols(colDef.caGroupe).Visible = Me.chkDisplayVentes.Checked
					.Cols(colDef.nbJours).Visible = Me.chkDisplayVentes.Checked
					.Cols(colDef.lastDate).Visible = Me.chkDisplayVentes.Checked
				Else
					.Cols(1).Visible = False
					.Cols(colDef.dateStat).Visible = True
					.Cols(colDef.caGroupe).Visible = False
					If currentGroupMode = GroupByEnum.jour Then
						.Cols(colDef.jMoy).Visible = False
						.Cols(colDef.nbJours).Visible = False
						.Cols(colDef.lastDate).Visible = False
					Else
						.Cols(colDef.jMoy).Visible = Me.chkDisplayVentes.Checked
						.Cols(colDef.nbJours).Visible = Me.chkDisplayVentes.Checked
						.Cols(colDef.lastDate).Visible = Me.chkDisplayVentes.Checked
					End If
				End If

				.Cols(colDef.nbPiece).Visible = Me.chkDisplayVentes.Checked
				.Cols(colDef.nbVente).Visible = Me.chkDisplayVentes.Checked
				.Cols(colDef.panMoy).Visible = Me.chkDisplayVentes.Checked
				.Cols(colDef.nbPcVte).Visible = Me.chkDisplayVentes.Checked

				.Cols(colDef.passages).Visible = Me.chkDisplayPassages.Checked
				.Cols(colDef.realisation).Visible = Me.chkDisplayPassages.Checked

				' TTC stays visible if either sales or accounting information is requested.
				.Cols(colDef.pxVente).Visible = Me.chkDisplayVentes.Checked Or Me.chkDisplayInfoComptables.Checked
				.Cols(colDef.pxVenteHT).Visible = Me.chkDisplayInfoComptables.Checked
				.Cols(colDef.tva).Visible = Me.chkDisplayInfoComptables.Checked
				' Before a total row exists (totalRow = -1), the five TVA columns stay hidden.
				' After that, a column is shown only if its total is non-zero. ComputeTotal
				' repeats this test once the totals are known.
				For i As Integer = 0 To 4
					If totalRow = -1 Then
						.Cols(colDef.tva1 + i).Visible = False
					Else
						.Cols(colDef.tva1 + i).Visible = Me.chkDisplayInfoComptables.Checked _
														 AndAlso gGlobalOptions.MultipleTVA _
														 AndAlso CDbl(Me.fgResult(totalRow, colDef.tva1 + i)) <> 0
					End If
				Next

				.Cols(colDef.especes).Visible = Me.chkDisplayInfoComptables.Checked
				.Cols(colDef.cheque).Visible = Me.chkDisplayInfoComptables.Checked
				.Cols(colDef.carte).Visible = Me.chkDisplayInfoComptables.Checked
				.Cols(colDef.depense).Visible = Me.chkDisplayInfoComptables.Checked

				.Cols(colDef.pxAchat).Visible = Me.chkDisplayAchats.Checked And Utils.CanViewPA
				.Cols(colDef.txMarge).Visible = Me.chkDisplayAchats.Checked And Utils.CanViewPA
				.Cols(colDef.margeNette).Visible = Me.chkDisplayAchats.Checked And Utils.CanViewPA
				.Cols(colDef.pourcMargeNette).Visible = Me.chkDisplayAchats.Checked And Utils.CanViewPA

				.Cols(colDef.totVenteReel).Visible = Me.chkDisplayVentesReel.Checked
				.Cols(colDef.nbPieceReel).Visible = Me.chkDisplayVentesReel.Checked
				.Cols(colDef.nbVenteReel).Visible = Me.chkDisplayVentesReel.Checked
				.Cols(colDef.panMoyReel).Visible = Me.chkDisplayVentesReel.Checked
				.Cols(colDef.nbPcVteReel).Visible = Me.chkDisplayVentesReel.Checked
				.Cols(colDef.remise).Visible = Me.chkDisplayReduc.Checked
				.Cols(colDef.coefReduc).Visible = Me.chkDisplayReduc.Checked
				.Cols(colDef.remiseBqEsp).Visible = False
				Select Case currentGroupMode
					Case GroupByEnum.jour
						fgResult.Cols(colDef.dateStat).Caption = "Jours"
						.Cols(colDef.dateStat).Format = "ddd dd/MM/yyyy"
						' The bank cash deposit column is shown only in day grouping, with
						' accounting information on, exactly one store selected and one of the two
						' configuration flags set.
						.Cols(colDef.remiseBqEsp).Visible = _
						  (gDBConfigMgr.IsPriviRio Or gDBConfigMgr.IsDorleNex) _
						  AndAlso Me.chkDisplayInfoComptables.Checked _
						  AndAlso gMagSelector.SelectedElemList.Count = 1

					Case GroupByEnum.mois
						fgResult.Cols(colDef.dateStat).Caption = "Mois"
						.Cols(colDef.dateStat).Format = "MMMM yyyy"
					Case GroupByEnum.annee
						fgResult.Cols(colDef.dateStat).Caption = "Années"
						.Cols(colDef.dateStat).Format = "yyyy"
				End Select
				.EndUpdate()

			End With
		End If
	End Sub
	''' <summary>
	''' Each change of period type swaps the grouping choices and disables the action buttons until
	''' the next search. A period type outside the three handled here throws.
	''' </summary>
	Private Sub HandlePeriodeChange()
		EnableActionButtons(False)

		Select Case ucSelectPeriode1.typePeriode
			Case TypePeriodeEnum.Annee
				Me.cbGroupBy.DataSource = listGroupMonth
			Case TypePeriodeEnum.Semaine
				Me.cbGroupBy.DataSource = listGroupDay
			Case TypePeriodeEnum.Libre
				Me.cbGroupBy.DataSource = listGroupPeriod
			Case Else
				Throw New cTools.SyvozaException("Période non gérée")
		End Select
	End Sub

	''' <summary>
	''' Index of the last column appended by GetCol; 0 means no such column exists.
	''' </summary>
	Dim lastColCC As Integer = 0
	Protected Overrides Function PreProcessSearch() As Boolean
		' Each removal at index lastCol shifts the next added column down into that index. For
		' example, lastColCC = 39 gives three passes that remove the old columns 37, 38 and 39.
		' With lastColCC = 0 the loop does not run, because lastCol is 37.
		For i As Integer = colDef.lastCol To lastColCC
			Me.fgResult.Cols.Remove(colDef.lastCol)
		Next
		lastColCC = 0

		Return True
	End Function
	''' <summary>
	''' Returns the number of data rows laid out, or 0 when the view is empty. Month grouping on a
	''' free period is widened to full months, and year grouping always to full years, before the
	''' period is saved and searched. Only the chosen view's table is filled.
	''' </summary>
	Protected Overrides Function FillGrid() As Integer
		Dim rowNum As Integer
		Dim dr As C1.Data.C1DataRow
		Dim row As C1.Win.C1FlexGrid.Row
		Dim dateDeb As Date
		Dim dateFin As Date
		Dim idx As Integer
		Dim range As C1.Win.C1FlexGrid.CellRange

		Select Case currentGroupMode
			Case GroupByEnum.magasin
				currentDV = dvSyntCA
			Case GroupByEnum.jour
				currentDV = dvSyntCAJour
			Case GroupByEnum.mois
				currentDV = dvSyntCAMois
				If ucSelectPeriode1.typePeriode = TypePeriodeEnum.Libre Then
					ucSelectPeriode1.ChangePeriodToFullMonths()
				End If
			Case GroupByEnum.annee
				currentDV = dvSyntCAAnnee
				ucSelectPeriode1.ChangePeriodToFullYears()
			Case Else
				Throw New cTools.SyvozaException("type de groupement non supporté")
		End Select
		Me.ucSelectPeriode1.SavePeriode()
		Me.BeginDatabaseSearch()

		Dim fillView() As String = {currentDV.TableViewName}

		DSSyntheseCA.Clear()
		DSSyntheseCA.Fill(fillView)
		' Runs before any rows are added, so the dateStat format ("yyyy" or "MMMM yyyy") is in
		' place for the year lookup further down.
		ChangeVisualisation()
		If currentDV.Count = 0 Then
			Me.EndDatabaseSearch()
			Return 0
		End If

		Me.EndDatabaseSearch()

		With Me.fgResult
			Select Case currentGroupMode
				' Store grouping creates one row per selected store, with its id in column 0. Data
				' rows are later matched against it, and an idmag with no grid row throws.
				Case GroupByEnum.magasin
					Dim listMag As C1.Data.C1DataView = gMagSelector.SelectedElemList()
					For rowNum = 0 To listMag.Count - 1
						row = .Rows.Add
						row(0) = CInt(listMag(rowNum).Item("id"))
						row(1) = CStr(listMag(rowNum).Item("raison_sociale"))
					Next
					rowNum = listMag.Count

				' One row per year from dateDeb. For example, a full-year period spanning three
				' years gives three rows.
				Case GroupByEnum.annee
					rowNum = 0
					dateDeb = Me.ucSelectPeriode1.dateDeb
					dateFin = Me.ucSelectPeriode1.dateFin
					While dateDeb <= dateFin
						row = .Rows.Add
						row(colDef.dateStat) = dateDeb
						dateDeb = dateDeb.AddYears(1)
						rowNum = rowNum + 1
					End While

				' One row per month from dateDeb. Data rows are matched on the 1st of their month,
				' so these row dates must fall on the 1st to be found.
				Case GroupByEnum.mois
					dateDeb = Me.ucSelectPeriode1.dateDeb
					dateFin = Me.ucSelectPeriode1.dateFin
					rowNum = 0
					While dateDeb <= dateFin
						row = .Rows.Add
						row(colDef.dateStat) = dateDeb
						dateDeb = dateDeb.AddMonths(1)
						rowNum = rowNum + 1
					End While

				' Day grouping adds one row per data row in the loop below, with no lookup.
				Case GroupByEnum.jour
					rowNum = currentDV.Count

			End Select
			' Zero-fills the pre-built rows so that a store or period with no data shows 0 instead
			' of an empty cell. Ratios skipped by a zero guard keep this 0.
			If currentGroupMode <> GroupByEnum.jour Then
				range = .GetCellRange(Me.fixedRows, colDef.pxVente, .Rows.Count - 1, colDef.depense)
				range.Data = 0
			End If
			For i As Integer = 0 To currentDV.Count - 1
				dr = currentDV(i)
				' VB's / operator gives a Double, so this passes a fraction between 0 and 1.
				Me.StepProgressBar(i / currentDV.Count)

				If currentGroupMode = GroupByEnum.jour Then
					row = .Rows.Add
					row(colDef.dateStat) = dr("date")
					range = .GetCellRange(row.Index, colDef.pxVente, row.Index, colDef.depense)
					range.Data = 0
				Else
					Select Case currentGroupMode
						Case GroupByEnum.magasin
							idx = .FindRow(dr("idmag"), Me.FixedRows - 1, 0, False)
							If idx = -1 Then
								Throw New cTools.SyvozaException("La grille ne correspond pas aux données ! Magasin: " & CInt(dr("idMag")) & ", " & CStr(dr("nomMag")))
							End If

						Case GroupByEnum.annee
							' The string overload of FindRow compares the cell's displayed text,
							' which is the year in the "yyyy" format set by ChangeVisualisation.
							idx = .FindRow(CStr(dr("Annee")), Me.FixedRows - 1, colDef.dateStat, False, True, False)
							If idx = -1 Then
								Throw New cTools.SyvozaException("La grille ne correspond pas aux données ! Année: " & CStr(dr("Annee")))
							End If

						Case GroupByEnum.mois
							idx = .FindRow(New Date(CInt(dr("Annee")), CInt(dr("Mois")), 1), Me.FixedRows - 1, colDef.dateStat, False)
							If idx = -1 Then
								Throw New cTools.SyvozaException("La grille ne correspond pas aux données ! Mois: " & (New Date(CInt(dr("Annee")), CInt(dr("Mois")), 1)).ToShortDateString)
							End If

					End Select

					row = .Rows(idx)
				End If
				row(colDef.pxVente) = dr("PxVente")
				row(colDef.pxVenteHT) = dr("PxVenteHT")
				' The TVA amount is TTC minus HT; for example, 120 − 100 = 20.
				row(colDef.tva) = CDbl(dr("pxVente")) - CDbl(dr("pxVenteHT"))
				If gGlobalOptions.MultipleTVA Then
					row(colDef.tva1) = CDbl(dr("montantTVA1"))
					row(colDef.tva2) = CDbl(dr("montantTVA2"))
					row(colDef.tva3) = CDbl(dr("montantTVA3"))
					row(colDef.tva4) = CDbl(dr("montantTVA4"))
					row(colDef.tva5) = CDbl(dr("montantTVA5"))
				End If
				row(colDef.nbJours) = dr("nbJours")
				row(colDef.lastDate) = dr("lastDate")
				row(colDef.jMoy) = CDbl(dr("PxVente")) / CDbl(dr("nbJours"))
				row(colDef.pxAchat) = dr("PxAchat")
				If CDbl(dr("PxAchat")) <> 0 Then
					' The markup ratio is TTC over purchase, for example 150 / 60 = 2.5. With a
					' purchase of 0, the cell keeps its zero-fill.
					row(colDef.txMarge) = CDbl(dr("PxVente")) / CDbl(dr("PxAchat"))
				End If
				' The net margin uses HT: 100 − 60 = 40, and 40 / 100 = 0.4 for the percentage
				' column.
				row(colDef.margeNette) = CDbl(dr("PxVenteHT")) - CDbl(dr("PxAchat"))
				If CDbl(dr("PxVenteHT")) <> 0 Then
					row(colDef.pourcMargeNette) = CDbl(row(colDef.margeNette)) / CDbl(dr("PxVenteHT"))
				End If
				row(colDef.nbPiece) = dr("nbArticle")
				Dim nbVentes As Integer = CInt(dr("nbVente"))
				row(colDef.nbVente) = nbVentes
				' For example, 600 TTC over 12 sales gives a 50 average basket, and 30 pieces over
				' 12 sales give 2.5 pieces per sale.
				If nbVentes <> 0 Then
					row(colDef.panMoy) = CDbl(dr("PxVente")) / nbVentes
					row(colDef.nbPcVte) = CDbl(dr("nbArticle")) / nbVentes
				End If

				row(colDef.totVenteReel) = dr("totVenteReel")
				row(colDef.nbPieceReel) = dr("nbArticleReel")
				Dim nbVentesReel As Integer = CInt(dr("nbVenteReel"))
				row(colDef.nbVenteReel) = nbVentesReel
				If nbVentesReel <> 0 Then
					row(colDef.panMoyReel) = CDbl(dr("totVenteReel")) / nbVentesReel
					row(colDef.nbPcVteReel) = CDbl(dr("nbArticleReel")) / nbVentesReel
				End If

				row(colDef.remise) = dr("Remise")
				If CDbl(dr("Remise")) + CDbl(dr("PxVente")) <> 0 Then
					' The discount is a percentage of the pre-discount amount. For example, Remise
					' 25 and PxVente 75 give 25 / 100 × 100 = 25.
					row(colDef.coefReduc) = CDbl(dr("Remise")) / (CDbl(dr("Remise")) + CDbl(dr("PxVente"))) * 100
				End If

				row(colDef.especes) = dr("especes")
				row(colDef.cheque) = dr("cheque")
				row(colDef.carte) = dr("carte")
				row(colDef.depense) = dr("depense")

				Dim nbPassages As Integer = CInt(dr("nbPassage"))
				row(colDef.passages) = nbPassages
				If nbPassages <> 0 Then
					' Integer operands with / still give a Double: 12 sales over 40 passages give
					' 0.3.
					row(colDef.realisation) = nbVentes / nbPassages
				End If
			Next
			Return rowNum
		End With
	End Function

	''' <summary>
	''' The base call fills the total row first. Summing per-row ratios would be meaningless, so
	''' coefReduc is recomputed here from the summed discount and TTC.
	''' </summary>
	Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
		MyBase.ComputeTotal(clearGrid)

		With Me.fgResult.Rows(totalRow)
			If CDbl(.Item(colDef.remise)) + CDbl(.Item(colDef.pxVente)) <> 0 Then
				.Item(colDef.coefReduc) = CDbl(.Item(colDef.remise)) / (CDbl(.Item(colDef.remise)) + CDbl(.Item(colDef.pxVente))) * 100
			End If

			' Store grouping is tested through the combo value 0. Each row gets its share of the
			' total TTC; for example, 3000 of 12000 gives 0.25, and the total row gets 1.
			If CInt(Me.cbGroupBy.SelectedValue) = 0 AndAlso CDbl(.Item(colDef.pxVente)) <> 0 Then
				Dim totPtcCA As Double
				Dim totVentes As Integer = 0
				For i As Integer = firstDataRow To lastDataRow
					totPtcCA = CDbl(fgResult(i, colDef.pxVente)) / CDbl(.Item(colDef.pxVente))
					fgResult(i, colDef.caGroupe) = totPtcCA

					' Only rows with recorded passages add their sales to the numerator. For
					' example, a store with 10 sales and 40 passages plus one with 20 sales and
					' none give 10 / 40 = 0.25 against a passages total of 40.
					If CInt(fgResult(i, colDef.passages)) <> 0 Then
						totVentes = totVentes + CInt(fgResult(i, colDef.nbVente))
					End If
				Next i
				.Item(colDef.caGroupe) = 1

				If CInt(.Item(colDef.passages)) <> 0 Then
					.Item(colDef.realisation) = totVentes / CInt(.Item(colDef.passages))
				End If
			End If
			' The TVA columns are re-evaluated now that their totals exist, using the same
			' non-zero rule as ChangeVisualisation.
			If gGlobalOptions.MultipleTVA Then
				For i As Integer = 0 To 4
					Me.fgResult.Cols(colDef.tva1 + i).Visible = Me.chkDisplayInfoComptables.Checked _
													   AndAlso CDbl(.Item(colDef.tva1 + i)) <> 0
				Next
			End If
		End With
	End Sub

	''' <summary>
	''' Returns the index of the appended column whose name matches, ignoring case. If none matches,
	''' it adds a currency column in its own descriptor, with its caption in row 1. It then moves
	''' lastColCC to the new column and widens the "Détails C.C." caption in row 0 over all appended
	''' columns.
	''' </summary>
	Private Function GetCol(ByVal colName As String) As Integer
		For i As Integer = colDef.lastCol To lastColCC
			If Me.fgResult.Cols(i).Name.ToLower = colName.ToLower Then
				Return i
			End If
		Next

		Me.ColList.Add(New cGridColDesc(colName, cGridColDesc.gridColType.typeCurrency, 2))
		Dim col As C1.Win.C1FlexGrid.Column = Me.fgResult.Cols.Add
		col.Caption = colName
		col.Name = colName
		col.DataType = GetType(Double)
		col.Format = "c"
		col.AllowEditing = False
		col.Visible = chkDisplayDetailsCC.Checked
		Me.fgResult(1, col.Index) = colName

		lastColCC = col.Index
		With Me.fgResult.GetCellRange(0, colDef.lastCol, 0, lastColCC)
			.Data = "Détails C.C."
		End With
		Return lastColCC
	End Function

	''' <summary>
	''' For each appended column, writes the sum over the data rows into the total row.
	''' </summary>
	Private Sub ComputeTotalCC()
		Dim total As Double
		For col As Integer = colDef.lastCol To lastColCC
			total = 0
			For row As Integer = firstDataRow To lastDataRow
				total += CDbl(Me.fgResult(row, col))
			Next
			Me.fgResult(totalRow, col) = total
		Next
	End Sub
	''' <summary>
	''' Options are saved first, so the stored checkbox states match this form before another
	''' instance is opened.
	''' </summary>
	Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
		SaveDialogOptions()

		Select Case currentGroupMode
			Case GroupByEnum.jour
				' In day grouping, a zoom on the passages column by a user with edit rights edits
				' that day's count through "UpdatePassage". Once the count is entered, the row's
				' realisation and the totals are updated in place without a new search.
				If Me.fgResult.Col = colDef.passages AndAlso UserCanEdit Then
					Dim nbPassages As Integer = gridRow(colDef.passages)
					If EnterInteger("Nombre de passages", nbPassages) Then
						With New cProcExec("UpdatePassage")
							.AddParam("idMag", gMagSelector.MonoSelection)
							.AddParam("date", CDate(gridRow(colDef.dateStat)).ToShortDateString)
							.AddParam("passage", nbPassages)
							.Exec()
						End With
						gridRow(colDef.passages) = nbPassages
						If nbPassages = 0 Then
							gridRow(colDef.realisation) = 0
						Else
							gridRow(colDef.realisation) = CInt(gridRow(colDef.nbVente)) / nbPassages
						End If
						'Refaire les moyennes des totaux;
						ComputeTotal(False)

						Return
					End If

				End If

			' A year or month row opens a child form grouped one level finer at the row's date.
			Case GroupByEnum.annee, GroupByEnum.mois
				Using frmSynthDetail As New frmCASyntVente
					frmSynthDetail.ShowDialog(Me.currentGroupMode, CDate(gridRow(colDef.dateStat)))
				End Using

			' A store row opens a child form on that store alone, over this form's period.
			Case GroupByEnum.magasin
				Using frmSynthDetail As New frmCASyntVente
					'Appel en mode jour sur le magasin selecte.
					frmSynthDetail.ShowDialog(CInt(gridRow(0)), Me.ucSelectPeriode1.dateDeb, Me.ucSelectPeriode1.dateFin)
				End Using
		End Select
	End Sub

	''' <summary>
	''' The header rows hold the store selection title, then the period text, then the grouping
	''' label.
	''' </summary>
	Protected Overrides Sub PrepareHeaders()
		headerTable = cp.PrepareHeaderTable

		cp.AddTableText(headerTable, 0, 0, gMagSelector.Title, slCommun.CGridPrinter.PrintStyleEnum.pseDocTitle, True)
		headerTable.Cells(1, 0).Text = "Plage de date: " & Me.ucSelectPeriode1.valuePeriode
		Select Case currentGroupMode
			Case GroupByEnum.magasin
				headerTable.Cells(2, 0).Text = "Groupement par magasin"
			Case GroupByEnum.annee
				headerTable.Cells(2, 0).Text = "Groupement par année"
			Case GroupByEnum.mois
				headerTable.Cells(2, 0).Text = "Groupement par mois"
			Case GroupByEnum.jour
				headerTable.Cells(2, 0).Text = "Groupement par jour"
		End Select
	End Sub

	''' <summary>
	''' Restores the global store selection if the store drill-down replaced it, before the base
	''' decides on closing.
	''' </summary>
	Protected Overrides Function AllowClosingForm() As Boolean
		If savedList Then
			gMagSelector.RestoreMagSelection()
		End If
		Return MyBase.AllowClosingForm()
	End Function

	''' <summary>
	''' With several stores and some data, the tooltip shows the per-store average. For example, a
	''' total of 12000 over 4 stores gives 3000.
	''' </summary>
	Protected Overrides Sub MouseEnterCell(ByVal row As Integer, ByVal col As Integer)
		If gMagSelector.SelectedElemCount > 1 AndAlso dataRows <> 0 Then
			Select Case col
				Case colDef.pxVente
					tTip.SetToolTip(Me.fgResult, String.Format("C.A. moyen T.T.C.: {0:c}", CDbl(fgResult(totalRow, colDef.pxVente)) / gMagSelector.SelectedElemCount))
				Case colDef.pxVenteHT
					tTip.SetToolTip(Me.fgResult, String.Format("C.A. moyen H.T.: {0:c}", CDbl(fgResult(totalRow, colDef.pxVenteHT)) / gMagSelector.SelectedElemCount))
			End Select
		End If
	End Sub

	Private Sub chkDisplayVentes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayVentes.CheckedChanged
		ChangeVisualisation()
	End Sub

	Private Sub chkDisplayPassages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayPassages.CheckedChanged
		ChangeVisualisation()
	End Sub

	Private Sub chkDisplayAchats_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayAchats.CheckedChanged
		ChangeVisualisation()
	End Sub

	Private Sub chkDisplayVentesReel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayVentesReel.CheckedChanged
		ChangeVisualisation()
	End Sub

	Private Sub chkDisplayReduc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayReduc.CheckedChanged
		ChangeVisualisation()
	End Sub

	Private Sub chkDisplayInfoComptables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayInfoComptables.CheckedChanged
		ChangeVisualisation()
	End Sub

	''' <summary>
	''' Toggles only the columns appended by GetCol; with lastColCC = 0 the loop does not run.
	''' </summary>
	Private Sub chkDisplayDetailsCC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayDetailsCC.CheckedChanged
		For col As Integer = colDef.lastCol To lastColCC
			Me.fgResult.Cols(col).Visible = Me.chkDisplayDetailsCC.Checked
		Next
	End Sub

	Private Sub ucSelectPeriode_FilterChanged() Handles ucSelectPeriode1.FilterChanged
		HandlePeriodeChange()
	End Sub

	''' <summary>
	''' The new grouping applies at the next search; the action buttons stay disabled until then.
	''' </summary>
	Private Sub cbGroupBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupBy.SelectedIndexChanged
		currentGroupMode = CInt(Me.cbGroupBy.SelectedValue)

		Me.EnableActionButtons(False)
	End Sub
	''' <summary>
	''' Stores the seven display checkboxes so that LoadDialogOptions can bring them back.
	''' </summary>
	Protected Overrides Sub SaveDialogOptions()
		gDialogOptMgr.SetOption(Me, Me.chkDisplayVentes)
		gDialogOptMgr.SetOption(Me, Me.chkDisplayAchats)
		gDialogOptMgr.SetOption(Me, Me.chkDisplayVentesReel)
		gDialogOptMgr.SetOption(Me, Me.chkDisplayReduc)
		gDialogOptMgr.SetOption(Me, Me.chkDisplayInfoComptables)
		gDialogOptMgr.SetOption(Me, Me.chkDisplayPassages)
		gDialogOptMgr.SetOption(Me, Me.chkDisplayDetailsCC)
	End Sub
	''' <summary>
	''' The defaults apply when nothing is stored: sales and card details on, everything else off.
	''' </summary>
	Protected Overrides Sub LoadDialogOptions()
		gDialogOptMgr.GetOption(Me, Me.chkDisplayVentes, True)
		gDialogOptMgr.GetOption(Me, Me.chkDisplayAchats, False)
		gDialogOptMgr.GetOption(Me, Me.chkDisplayVentesReel, False)
		gDialogOptMgr.GetOption(Me, Me.chkDisplayReduc, False)
		gDialogOptMgr.GetOption(Me, Me.chkDisplayInfoComptables, False)
		gDialogOptMgr.GetOption(Me, Me.chkDisplayPassages, False)
		gDialogOptMgr.GetOption(Me, Me.chkDisplayDetailsCC, True)
	End Sub

End Class
