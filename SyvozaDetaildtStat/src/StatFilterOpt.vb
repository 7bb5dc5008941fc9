''' <summary>
''' Holds statistics filter settings as assembly-scoped Friend fields, most with preset defaults.
''' </summary>
Public Class StatFilterOpt
    Friend displayAll As Boolean = False
    Friend topn As Integer = 50
    Friend idFourn As Integer = 0
    Friend idCat As Integer = 0
    Friend idSCat As Integer = 0
    Friend idCrit As Integer = 0
    ''' <summary>
    ''' Unlike the id fields, the name fields have no initializer, so they start as Nothing.
    ''' </summary>
    Friend nomFourn As String
    Friend nomCat As String
    Friend nomSCat As String
    Friend nomCrit As String
End Class
