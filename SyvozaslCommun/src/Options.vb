''' <summary>Requêtes paramétrées (@p0, @p1...) sur la base du programme.</summary>
Friend Module CommunDb

    Private Function Commande(ByVal cn As SqlConnection, ByVal sql As String, ByVal valeurs() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, cn)
        For i As Integer = 0 To valeurs.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(valeurs(i), DBNull.Value))
        Next
        cn.Open()
        Return cmd
    End Function

    ''' <summary>Lignes rendues (DBNull devient Nothing).</summary>
    Friend Function Lignes(ByVal sql As String, ByVal ParamArray valeurs() As Object) As List(Of Object())
        Dim res As New List(Of Object())
        Using cn As New SqlConnection(gDBConfigMgr.cxString), cmd = Commande(cn, sql, valeurs), rd = cmd.ExecuteReader()
            While rd.Read()
                Dim ligne(rd.FieldCount - 1) As Object
                For i As Integer = 0 To rd.FieldCount - 1
                    ligne(i) = If(rd.IsDBNull(i), Nothing, rd.GetValue(i))
                Next
                res.Add(ligne)
            End While
        End Using
        Return res
    End Function

    ''' <summary>Première valeur de la première ligne, Nothing sans ligne.</summary>
    Friend Function Valeur(ByVal sql As String, ByVal ParamArray valeurs() As Object) As Object
        Dim l = Lignes(sql, valeurs)
        Return If(l.Count = 0, Nothing, l(0)(0))
    End Function

    Friend Sub Executer(ByVal sql As String, ByVal ParamArray valeurs() As Object)
        Using cn As New SqlConnection(gDBConfigMgr.cxString), cmd = Commande(cn, sql, valeurs)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Module

''' <summary>Droits du poste de travail (dbo.posteRight : droits accordés à chaque poste).</summary>
Public Class cAdminOptMgr
    Private _droits As List(Of Integer)

    Public Function HasRight(ByVal droit As PosteAccess) As Boolean
        If _droits Is Nothing Then
            _droits = Lignes("SELECT droit FROM dbo.posteRight WHERE idPoste = @p0", CInt(slBase.defs.MyPoste.PosteId)).Select(Function(l) CInt(l(0))).ToList()
        End If
        Return _droits.Contains(droit)
    End Function
End Class

''' <summary>Options générales de l'installation (dbo.globalOpt : clé, valeur), lues une fois.</summary>
Public Class cGlobalOptions
    Private _opt As Dictionary(Of String, String)

    Private Function Opt(ByVal cle As String) As String
        If _opt Is Nothing Then
            _opt = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each l In Lignes("SELECT cle, valeur FROM dbo.globalOpt")
                _opt(CStr(l(0))) = CStr(l(1))
            Next
        End If
        Dim v As String = Nothing
        Return If(_opt.TryGetValue(cle, v), v, "0")
    End Function

    ''' <summary>Plusieurs taux de T.V.A. sont en usage.</summary>
    Public ReadOnly Property MultipleTVA As Boolean
        Get
            Return Opt("MultipleTVA") = "1"
        End Get
    End Property

    ''' <summary>Les articles ont une longueur.</summary>
    Public ReadOnly Property UseLongueur As Boolean
        Get
            Return Opt("UseLongueur") = "1"
        End Get
    End Property

    ''' <summary>Les commandes GC (clients, internes) sont en usage.</summary>
    Public ReadOnly Property UsePR As Boolean
        Get
            Return Opt("UsePR") = "1"
        End Get
    End Property

    ''' <summary>Nombre de décimales des quantités (0 : quantités entières).</summary>
    Public ReadOnly Property QttDecimales As Integer
        Get
            Return CInt(Opt("QttDecimales"))
        End Get
    End Property

    ''' <summary>Type des colonnes de quantités.</summary>
    Public ReadOnly Property QttType As Type
        Get
            Return If(QttDecimales = 0, GetType(Integer), GetType(Decimal))
        End Get
    End Property

    ''' <summary>Format des colonnes de quantités.</summary>
    Public ReadOnly Property QttStringFormat As String
        Get
            Return If(QttDecimales = 0, "#,##0", "#,##0." & New String("0"c, QttDecimales))
        End Get
    End Property

    ''' <summary>Quantité au type et à la précision des quantités.</summary>
    Public Function QttValue(ByVal qtt As Decimal) As Object
        If QttDecimales = 0 Then Return CInt(Math.Round(qtt))
        Return Math.Round(qtt, QttDecimales)
    End Function
End Class

''' <summary>Description du modèle consulté (SetModel l'établit).</summary>
Public Class cModInfo
    Public Property IdMod As Integer
    Public Property ModelFullDesc As String = ""

    ''' <summary>Lit le modèle : "Fournisseur - Modèle (Catégorie / Sous-catégorie)".</summary>
    Public Sub SetModel(ByVal idMod As Integer)
        Me.IdMod = idMod
        Dim l = Lignes("SELECT f.raison_sociale, m.nom, c.nom, s.nom FROM dbo.model m LEFT JOIN dbo.fournmag f ON f.id = m.idfourn " &
                       "LEFT JOIN dbo.souscategorie s ON s.id = m.idscat LEFT JOIN dbo.categorie c ON c.id = s.idcat WHERE m.id = @p0", idMod)
        ModelFullDesc = If(l.Count = 0, "", String.Format("{0} - {1} ({2} / {3})", l(0)))
    End Sub
End Class

''' <summary>
''' Options datées de l'installation (dbo.globalOpt, clé = nom de l'option, date en aaaa-mm-jj) :
''' début de l'exercice fiscal, dernière clôture, archivage.
''' </summary>
Public Class cMiscOpt
    Public Enum MiscOpt
        DateDebutExerciceFiscal
        LastClotureDate
        ArchivedToDate
    End Enum

    Public Shared Function GetOption(ByVal opt As MiscOpt) As Object
        Return Valeur("SELECT valeur FROM dbo.globalOpt WHERE cle = @p0", opt.ToString())
    End Function

    ''' <summary>La date enregistrée ; Nothing (Date.MinValue) si l'option n'est pas posée.</summary>
    Public Shared Function GetDateOption(ByVal opt As MiscOpt) As Date
        Dim v = GetOption(opt)
        Return If(v Is Nothing, Nothing, Date.ParseExact(CStr(v), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Shared Sub SetDateOption(ByVal opt As MiscOpt, ByVal value As Date)
        Executer("DELETE FROM dbo.globalOpt WHERE cle = @p0", opt.ToString())
        Executer("INSERT INTO dbo.globalOpt (cle, valeur) VALUES (@p0, @p1)", opt.ToString(), value.ToString("yyyy-MM-dd"))
    End Sub
End Class
