''' <summary>Construit une chaîne d'éléments séparés par un séparateur donné.</summary>
Public Class cStringSeparator

    Private ReadOnly _separateur As String
    Private ReadOnly _elements As New List(Of String)

    Public Sub New(ByVal separateur As String)
        _separateur = separateur
    End Sub

    Public Sub AddElement(ByVal element As Object)
        ' Convert.ToString turns Nothing into "", so it still takes a slot.
        _elements.Add(Convert.ToString(element))
    End Sub

    Public ReadOnly Property Build As String
        Get
            ' Example: separator ", " with "a" and 2 gives "a, 2".
            Return String.Join(_separateur, _elements)
        End Get
    End Property

End Class
