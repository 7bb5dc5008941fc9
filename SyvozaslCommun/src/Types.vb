''' <summary>Type d'article spécial (colonne type des vues d'articles spéciaux).</summary>
Public Enum TypeArticleSpecial
    CarteCadeau = 1
    Service = 2
End Enum

''' <summary>Type de bon (document) que traite un écran.</summary>
Public Enum TypeBon
    Inventaire = 1
End Enum

Namespace Global.Syvoza
    ''' <summary>Type d'une opération du journal (dbo.logOperation.type).</summary>
    Public Enum TypeOperation
        ClotureFiscale = 1
    End Enum
End Namespace

''' <summary>Liste de couples (clé entière, libellé) gardant l'ordre d'ajout.</summary>
Public Class cKeyedList
    Private ReadOnly _keys As New List(Of Integer)
    Private ReadOnly _values As New List(Of String)

    Public Sub Add(ByVal key As Integer, ByVal value As String)
        _keys.Add(key)
        _values.Add(value)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _keys.Count
        End Get
    End Property

    Public ReadOnly Property Keys As IEnumerable(Of Integer)
        Get
            Return _keys
        End Get
    End Property

    Public ReadOnly Property Values As IEnumerable(Of String)
        Get
            Return _values
        End Get
    End Property

    Public Function KeyAt(ByVal index As Integer) As Integer
        Return _keys(index)
    End Function

    ''' <summary>Libellé de la clé, Nothing si elle est absente.</summary>
    Public Function ValueForKey(ByVal key As Integer) As String
        Dim i As Integer = _keys.IndexOf(key)
        Return If(i < 0, Nothing, _values(i))
    End Function
End Class

''' <summary>Options d'impression d'un écran.</summary>
Public Class cPrinterOpt
    ''' <summary>Orientation (valeur de defs.EPrintMode).</summary>
    Public Property printOrientation As Integer = EPrintMode.Portrait
End Class
