''' <summary>Élément de liste : texte affiché (Value) et identifiant (ID), pour DisplayMember/ValueMember.</summary>
Public Class ListItem

    Public Property Value As String
    Public Property ID As Integer

    Public Sub New(ByVal value As String, ByVal id As Integer)
        Me.Value = value
        Me.ID = id
    End Sub

    Public Overrides Function ToString() As String
        Return Value
    End Function

End Class
