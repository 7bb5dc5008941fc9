' Exports the non-cumulated search result to a semicolon-separated CSV file, with one line per
' article row of the grid and one quantity column per selected store. ExportArt checks the grid
' state and filters, asks for a file name and writes a header. It then queries purchase or sales
' statistics for the chosen stores and date range through a data context. These per-store
' quantities, and the model observations and references, are matched to each grid row by article
' id and model id and passed to GetArtLine. Progress and cancellation go through the shared status
' form frmS and the _SearchCancel flag.
Imports Syvoza.slCommun
Imports Syvoza.slBaseGrid
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools

Imports System.Windows.Forms
Imports System.text

Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun.defs


''' <summary>
''' Formulaire de recherche pour les statistiques par magasin
''' </summary>
''' <remarks></remarks>
Partial Public Class frmStatRecherche
    Inherits slBaseGrid.frmBaseRech
#Region ");"
#Region "Impression"



#Region "Export CSV"
    Private Sub ExportArt()
        ' Column 0 holds the article id and is visible only for a non-cumulated result; an empty
        ' result gives nothing to export.
        If Not fgResult.Cols(0).IsVisible OrElse dataRows = 0 Then
            SyvozaMessage.Show("Cette fonction n'est accessible que depuis le résultat d'une recherche non cumulée", "Export détail magasins")
            Exit Sub
        End If
        ' Export is refused when a seller is selected (_idVendeur other than -1) or when the GC
        ' filter is in GC type mode.
        If _idVendeur <> -1 Or UcGCFilter1.IsTypeGC Then
            SyvozaMessage.Show("Cette fonction n'est pas accessible avec un filtrage vendeur ou en mode GC", "Export détail magasins")
            Exit Sub
        End If
        Dim sFileName As String = ""
        Dim sOut As New StringBuilder
        Dim oRefs, oAssorti As Dictionary(Of Integer, String)
        Dim oMags As C1.Data.C1DataView
        oAssorti = New Dictionary(Of Integer, String)
        oRefs = New Dictionary(Of Integer, String)

        sFileName = slTools.cTools.GetSaveFileName("Fichier csv (*.csv)|*.csv", "Nom du fichier d'export")

        ' A Nothing file name stops the export before the status form is shown.
        If sFileName Is Nothing Then Exit Sub

        frmS.DisplayImage = slTools.frmStatus.StatusImageEnum.Logo
        frmS.AllowCancel = True
        frmS.ShowProgress = True
        frmS.AllowClose = False
        frmS.Show("Export en cours ...")
        ' Reset before the loop so that a cancel left from an earlier run does not stop this one.
        _SearchCancel = False


        Dim cs As New slTools.cStringSeparator(";")
        cs.AddElement("Code Syvoza")
        cs.AddElement("EAN")
        ' The supplier header is added only when column list entry 3 is visible.
        If ColList(3).Visible Then
            cs.AddElement("Fournisseur")
        End If
        cs.AddElement("Modèle")
        cs.AddElement("Categ")
        cs.AddElement("Sous categ")
        cs.AddElement("Couleur")
        cs.AddElement("Taille")
        cs.AddElement("Observation")
        cs.AddElement("Critère")
        cs.AddElement("Stocks")
        ' Price and quantity headers follow the stat type: purchase labels for Achat, sale labels
        ' for every other type, PA included.
        If _typeStat = TypeStatEnum.Achat Then
            cs.AddElement("P.A.M.")
            cs.AddElement("P.A.T.")
            cs.AddElement("Qtt A.")
        Else
            cs.AddElement("P.V.M.")
            cs.AddElement("P.V.T.")
            cs.AddElement("Qtt V.")
        End If


        oMags = gMagSelector.SelectedElemList
        ' One column per selected store, in selector order, headed by its initials; Référence
        ' comes after them.
        For i As Integer = 0 To oMags.Count - 1
            cs.AddElement(oMags(i)("initiales"))
        Next
        cs.AddElement("Référence")
        sOut.AppendLine(cs.Build)

        Try
            With Me
                Dim oIdList As List(Of Integer)
                Dim oResults As List(Of ArtResult)
                Dim oArtRes As List(Of ArtResult)
                Cursor.Current = Cursors.WaitCursor
                oIdList = gMagSelector.SelectedElemListOfInt
                Using oDC As New dcStatsDataContext(slConnect.defs.gDBConfigMgr.cxString)
                    ' Achat and PA both read StatAchats with the purchase date range; the other
                    ' types read StatVentes with the sales date range.
                    If _typeStat = TypeStatEnum.Achat Or _typeStat = TypeStatEnum.PA Then
                        ' Quantities are summed per article and store. For example, three lines of
                        ' 2, 1 and 4 for one article in one store give a single ArtResult with
                        ' quantite 7. The end bound is EndDate plus one day with a strict
                        ' less-than, so every time on the end date is included.
                        oResults = (From s In oDC.StatAchats
                                    Join m In oDC.FournMags On s.idMag Equals m.id
                                    Order By m.raison_sociale
                                    Where oIdList.Contains(s.idMag) And s.date >= ucDateASel.StartDate And s.date < ucDateASel.EndDate.AddDays(1)
                                    Group By s.idArt, s.idMag
                                    Into tot = Sum(s.quantite)
                                    Select New ArtResult With {.idArt = idArt, .idMag = idMag, .quantite = tot}).ToList


                        ' Maps each model id seen in the period to its observations text, used for
                        ' the Observation lookup in the row loop.
                        oAssorti = (From s In oDC.StatAchats
                                    Join m In oDC.Model On s.idMod Equals m.id
                                    Where oIdList.Contains(s.idMag) And s.date >= ucDateASel.StartDate And s.date < ucDateASel.EndDate.AddDays(1)
                                    Group By s.idMod, m.observations
                                    Into g = Group
                                    Select idMod, observations
                                    ).ToDictionary(Function(x) x.idMod, Function(y) y.observations)


                        ' Same mapping for the model reference, written in the last column.
                        oRefs = (From s In oDC.StatAchats
                                 Join m In oDC.Model On s.idMod Equals m.id
                                 Where oIdList.Contains(s.idMag) And s.date >= ucDateASel.StartDate And s.date < ucDateASel.EndDate.AddDays(1)
                                 Group By s.idMod, m.reference
                                 Into g = Group
                                 Select idMod, reference
                                 ).ToDictionary(Function(x) x.idMod, Function(y) y.reference)
                    Else
                        ' Sold mode keeps only sales lines that carry a seller id.
                        If UcGCFilter1.SelectedMode = GCFilterMode.Vendu Then
                            oResults = (From s In oDC.StatVentes
                                        Join m In oDC.FournMags On s.idMag Equals m.id
                                        Order By m.raison_sociale
                                        Where oIdList.Contains(s.idMag) And s.date >= ucDateVSel.StartDate And s.date < ucDateVSel.EndDate.AddDays(1) And s.idVendeur IsNot Nothing
                                        Group By s.idArt, s.idMag
                                        Into tot = Sum(s.quantite)
                                        Select New ArtResult With {.idArt = idArt, .idMag = idMag, .quantite = tot}).ToList
                        Else
                            oResults = (From s In oDC.StatVentes
                                        Join m In oDC.FournMags On s.idMag Equals m.id
                                        Order By m.raison_sociale
                                        Where oIdList.Contains(s.idMag) And s.date >= ucDateVSel.StartDate And s.date < ucDateVSel.EndDate.AddDays(1)
                                        Group By s.idArt, s.idMag
                                        Into tot = Sum(s.quantite)
                                        Select New ArtResult With {.idArt = idArt, .idMag = idMag, .quantite = tot}).ToList
                        End If


                        oAssorti = (From s In oDC.StatVentes
                                    Join m In oDC.Model On s.idMod Equals m.id
                                    Where oIdList.Contains(s.idMag) And s.date >= ucDateVSel.StartDate And s.date < ucDateVSel.EndDate.AddDays(1)
                                    Group By s.idMod, m.observations
                                    Into g = Group
                                    Select idMod, observations
                                    ).ToDictionary(Function(x) x.idMod, Function(y) y.observations)


                        oRefs = (From s In oDC.StatVentes
                                 Join m In oDC.Model On s.idMod Equals m.id
                                 Where oIdList.Contains(s.idMag) And s.date >= ucDateVSel.StartDate And s.date < ucDateVSel.EndDate.AddDays(1)
                                 Group By s.idMod, m.reference
                                 Into g = Group
                                 Select idMod, reference
                                 ).ToDictionary(Function(x) x.idMod, Function(y) y.reference)
                    End If
                    ' Progress is the row index over the last row; for example, row 50 with a last
                    ' row of 200 gives 25.
                    For i As Integer = firstDataRow To lastDataRow
                        frmS.progress = i / lastDataRow * 100
                        ' Lets the status form repaint and handle its cancel button while the loop
                        ' runs.
                        Application.DoEvents()
                        ' Group node rows and rows without a positive article id are skipped.
                        If Not fgResult.Rows(i).IsNode AndAlso CLng(fgResult(i, 0)) > 0 Then
                            Dim sAssorti As String
                            Dim sRef As String

                            ' Column 39 holds the model id. Values are wrapped in double quotes so
                            ' that a semicolon inside them does not split the field, and a model
                            ' missing from the dictionary gives an empty quoted field.
                            If oAssorti.ContainsKey(fgResult(i, 39)) Then
                                sAssorti = """" & oAssorti.Item(fgResult(i, 39)) & """"
                            Else
                                sAssorti = """"""
                            End If
                            If oRefs.ContainsKey(fgResult(i, 39)) Then
                                sRef = """" & oRefs.Item(fgResult(i, 39)) & """"
                            Else
                                sRef = """"""
                            End If
                            Dim idArt As Long = fgResult(i, 0)
                            ' Keeps only this article's per-store totals; GetArtLine receives them
                            ' together with the store id list.
                            oArtRes = oResults.Where(Function(x) x.idArt = idArt).ToList

                            sOut.AppendLine(GetArtLine(i, oArtRes, oIdList, sAssorti, sRef))
                        End If
                        ' On cancel the sub returns inside the Try, so no file is written, and
                        ' Finally still hides the status form and restores the cursor.
                        If _SearchCancel Then
                            Exit Sub
                        End If
                    Next
                End Using


            End With
            ' Overwrites any existing file and writes it with the system default encoding.
            My.Computer.FileSystem.WriteAllText(sFileName, sOut.ToString, False, System.Text.Encoding.Default)
            ' Hidden before the message box so the confirmation is not covered; Finally hides it
            ' again.
            DirectCast(frmS, Control).Hide()
            slTools.SyvozaMessage.Show("Fin de la procédure. Le fichier créé se trouve à l'emplacement suivant:", sFileName, "Export détail magasins")
        Catch ex As Exception
            ' Any failure, including one raised by the queries, is rethrown wrapped with the
            ' export message and the original exception.
            Throw New cTools.SyvozaException("Erreur d'export catalogue", ex)
        Finally
            DirectCast(frmS, Control).Hide()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#End Region


#End Region
End Class
