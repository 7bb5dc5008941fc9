Imports System.Drawing.Printing
Imports System.Transactions
Imports C1.Win.C1FlexGrid

''' <summary>Fonctions communes des écrans : base, droits, impression, grilles.</summary>
Public Module Utils

    ''' <summary>Conversions de valeurs (écrit slCommun.CV dans certains écrans).</summary>
    Public Class CV
        Inherits defs.CV
    End Class

#Region "Base"
    ''' <summary>
    ''' Enregistre la plage de dates de l'utilisateur connecté (dbo.filterDate, lue par les vues et
    ''' procédures au travers de dbo.userDateRange). Seules les dates comptent, pas les heures.
    ''' </summary>
    Public Sub StoreDateRange(ByVal dateDebut As Date, ByVal dateFin As Date)
        Executer("DELETE FROM dbo.filterDate WHERE uid = dbo.current_uid()")
        Executer("INSERT INTO dbo.filterDate (uid, dateDebut, dateFin) VALUES (dbo.current_uid(), @p0, @p1)", dateDebut.Date, dateFin.Date)
    End Sub

    ''' <summary>
    ''' Inscrit une opération au journal (dbo.logOperation). Dans une transaction, l'inscription
    ''' n'a lieu que si elle est validée.
    ''' </summary>
    Public Sub LogOperation(ByVal idMag As Integer, ByVal libelle As String, ByVal montant As Double, ByVal idRef As Integer, ByVal type As TypeOperation)
        Dim ecrire As Action = Sub()
                                   Using New TransactionScope(TransactionScopeOption.Suppress)
                                       Executer("INSERT INTO dbo.logOperation (uid, idMag, libelle, montant, idRef, type) VALUES (dbo.current_uid(), @p0, @p1, @p2, @p3, @p4)",
                                                idMag, libelle, CDec(montant), idRef, CInt(type))
                                   End Using
                               End Sub
        Dim tx As Transaction = Transaction.Current
        If tx Is Nothing Then
            ecrire()
        Else
            AddHandler tx.TransactionCompleted, Sub(s, e)
                                                    If e.Transaction.TransactionInformation.Status = TransactionStatus.Committed Then ecrire()
                                                End Sub
        End If
    End Sub

    ''' <summary>Ville du code postal (dbo.codePostal), chaîne vide si le code est inconnu.</summary>
    Public Function GetCity(ByVal codePostal As String) As String
        Return If(CStr(Valeur("SELECT MIN(ville) FROM dbo.codePostal WHERE code = @p0", Trim(codePostal))), "")
    End Function

    ''' <summary>Noms des critères du modèle.</summary>
    Public Function GetModCrit(ByVal idMod As Integer) As String
        Return If(CStr(Valeur("SELECT dbo.GetModCritNoms(@p0)", idMod)), "")
    End Function
#End Region

#Region "Droits"
    Private _paCx As String, _pa As Boolean

    ''' <summary>L'utilisateur voit les prix d'achat : il a le droit UserAccess.full.</summary>
    Public Function CanViewPA() As Boolean
        If _paCx <> gDBConfigMgr.cxString Then
            _pa = (CInt(If(Valeur("SELECT droits FROM dbo.users WHERE id = dbo.current_uid()"), 0)) And UserAccess.full) = UserAccess.full
            _paCx = gDBConfigMgr.cxString
        End If
        Return _pa
    End Function

    ''' <summary>Le poste montre les fournisseurs (il n'a pas le droit stockSpec).</summary>
    Public Function CanShowFourn() As Boolean
        Return Not gAdminOptMgr.HasRight(PosteAccess.stockSpec)
    End Function

    ''' <summary>Les commandes GC sont en usage : les écrans offrent le filtre de type de vente.</summary>
    Public Function CanUsePR() As Boolean
        Return gGlobalOptions.UsePR
    End Function
#End Region

#Region "Impression et grilles"
    Public Function HasPrinterInstalled() As Boolean
        Return PrinterSettings.InstalledPrinters.Count > 0
    End Function

    ''' <summary>Donne à une grille l'apparence des grilles de résultats.</summary>
    Public Sub SetGridVisualStyle(ByVal grid As C1FlexGrid)
        grid.Styles.Normal.BackColor = Color.White
        grid.Styles.Normal.ForeColor = Color.Black
        grid.Styles.Fixed.BackColor = Color.FromArgb(221, 231, 238)
        grid.Styles.Fixed.Font = New Font(grid.Font, FontStyle.Bold)
        grid.Styles.Highlight.BackColor = Color.FromArgb(51, 153, 255)
        grid.Styles.Highlight.ForeColor = Color.White
    End Sub
#End Region

End Module
